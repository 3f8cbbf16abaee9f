<%@ Page AutoEventWireup="false" Inherits="products_products_edit_choices" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Choices</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Choices: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgChoices" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="PropertyName" HeaderText="Name" />
<asp:BoundColumn DataField="DisplayName" HeaderText="Display Name" />
<asp:BoundColumn DataField="IsShared" HeaderText="Shared" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Delete" Text="Remove" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Update" Text="Move Up" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Cancel" Text="Move Down" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<p>New choice of type
<asp:DropDownList ID="lstChoiceType" runat="server">
<asp:ListItem Value="1">Text Input</asp:ListItem>
<asp:ListItem Value="2">Drop Down List</asp:ListItem>
<asp:ListItem Value="8">Radio Button List</asp:ListItem>
<asp:ListItem Value="9">HTML Area</asp:ListItem>
<asp:ListItem Value="21">Accessory Checkbox</asp:ListItem>
<asp:ListItem Value="22">Accessory Radio Button List</asp:ListItem>
<asp:ListItem Value="23">Accessory Drop Down List</asp:ListItem>
</asp:DropDownList>
<asp:ImageButton ID="btnNew" runat="server" AlternateText="New Choice" /></p>
<p>Shared choice
<asp:DropDownList ID="lstShared" runat="server" />
<asp:ImageButton ID="btnAddShared" runat="server" AlternateText="Add Shared Choice" /></p>
</td></tr></table>
</form>
</body>
</html>
