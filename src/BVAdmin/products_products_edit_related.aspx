<%@ Page AutoEventWireup="false" Inherits="products_products_edit_related" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Related Items</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Related Items: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td valign="top">
<h2>Related Items</h2>
<asp:ListBox ID="inCategories" runat="server" Rows="15" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDelCategories" runat="server" AlternateText="Remove Selected Items" />
</td>
<td valign="top">
<h2>Add Items</h2>
<uc:ProductPicker ID="ProductPicker1" runat="server" />
<asp:ImageButton ID="btnAddCategories" runat="server" AlternateText="Add Selected Items" />
</td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
