<%@ Page AutoEventWireup="false" Inherits="products_products_edit_categories" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Categories</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Categories: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:CheckBoxList ID="chkCategories" runat="server" />
<p><asp:ImageButton ID="btnSaveChanges" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
