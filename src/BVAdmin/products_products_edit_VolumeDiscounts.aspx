<%@ Page AutoEventWireup="false" Inherits="products_products_edit_VolumeDiscounts" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Volume Discounts</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Volume Discounts: <asp:Label ID="lblProductName" runat="server" /></h1>
<p>Site Price: <asp:Label ID="lblOriginalPrice" runat="server" /></p>
<asp:DataGrid ID="dgLevels" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Quantity">
<ItemTemplate><%# Eval("Qty") %></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="TotalBox" runat="server" Columns="5" Text='<%# Eval("Qty") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Price">
<ItemTemplate><%# Eval("Price") %></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="ChargeBox" runat="server" Columns="10" Text='<%# Eval("Price") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<h2>New Level</h2>
<table>
<tr><td align="right">Quantity:</td><td><asp:TextBox ID="QtyField" runat="server" Columns="5" /></td></tr>
<tr><td align="right">Price:</td><td><asp:TextBox ID="PriceField" runat="server" Columns="10" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnAddNewLevel" runat="server" AlternateText="Add New Level" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
