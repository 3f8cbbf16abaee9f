<%@ Page AutoEventWireup="false" Inherits="products_inventory2" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Inventory</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top">
<h1>Inventory</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>
<bvc:SelectDropDownList ID="SearchTypeField" runat="server" AutoPostBack="true">
<asp:ListItem Value="Keyword">Keyword</asp:ListItem>
<asp:ListItem Value="Type">Product Type</asp:ListItem>
<asp:ListItem Value="Category">Category</asp:ListItem>
<asp:ListItem Value="Vendor">Vendor</asp:ListItem>
<asp:ListItem Value="Manufacturer">Manufacturer</asp:ListItem>
</bvc:SelectDropDownList>
<asp:TextBox ID="KeywordField" runat="server" />
<bvc:SelectDropDownList ID="ProductTypeField" runat="server" Visible="false" />
<bvc:SelectDropDownList ID="VendorField" runat="server" Visible="false" />
<bvc:SelectDropDownList ID="ManufacturerField" runat="server" Visible="false" />
<asp:ImageButton ID="btnFind" runat="server" AlternateText="Find" />
</td></tr>
<tr><td>Show:
<bvc:SelectDropDownList ID="SearchFilterField" runat="server" AutoPostBack="true">
<asp:ListItem Value="4">All Products</asp:ListItem>
<asp:ListItem Value="5">All But Not Available</asp:ListItem>
<asp:ListItem Value="1">Available</asp:ListItem>
<asp:ListItem Value="2">Back Ordered</asp:ListItem>
<asp:ListItem Value="3">Temporarily Unavailable</asp:ListItem>
<asp:ListItem Value="0">Not Available</asp:ListItem>
</bvc:SelectDropDownList>
</td></tr>
<tr id="RowCategoryGrid" runat="server" visible="false"><td>
<asp:Label ID="CurrentCategory" runat="server" /><br />
<asp:Repeater ID="CategoryRepeater" runat="server">
<ItemTemplate><asp:LinkButton ID="btnCategory" runat="server" /><br /></ItemTemplate>
</asp:Repeater>
</td></tr>
</table>
<asp:DataGrid ID="dgProducts" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="ProductName" HeaderText="Name" />
<asp:BoundColumn DataField="InventoryAvailableQty" HeaderText="Available Qty" />
<asp:BoundColumn DataField="InventoryStatus" HeaderText="Status" />
<asp:TemplateColumn HeaderText="Action">
<ItemTemplate><asp:DropDownList ID="ActionField" runat="server">
<asp:ListItem Value="1">Add</asp:ListItem>
<asp:ListItem Value="2">Remove</asp:ListItem>
<asp:ListItem Value="3">Set To</asp:ListItem>
</asp:DropDownList></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Quantity">
<ItemTemplate><asp:TextBox ID="QuantityField" runat="server" Columns="5" Text="0" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSubmit" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
