<%@ Page AutoEventWireup="false" Inherits="products_products" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Products</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top">
<h1>Products</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Find Products</h2>
<uc:ProductPicker ID="ProductPicker1" runat="server" />
<p><asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit Selected Product" />
<mb:ConfirmedImageButton ID="btnDelete" runat="server" AlternateText="Delete Selected Products" Message="Delete the selected products?" /></p>
<h2>New Product</h2>
<table>
<tr><td>Product ID:</td><td><asp:TextBox ID="NewIDField" runat="server" Columns="20" /></td></tr>
<tr><td>Product Type:</td><td><asp:DropDownList ID="lstProductTypes" runat="server" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnAddProduct" runat="server" AlternateText="Add New Product" /></td></tr>
</table>
<h2>Clone Selected Product</h2>
<table>
<tr><td>New Product ID:</td><td><asp:TextBox ID="CloneIDField" runat="server" Columns="20" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnClone" runat="server" AlternateText="Clone Selected Product" /></td></tr>
</table>
<p><asp:ImageButton ID="btnAmazon" runat="server" AlternateText="Import From Amazon" /></p>
<mb:FirstFocus ID="FirstFocus1" runat="server" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="NewIDField" Button="btnAddProduct" />
<mb:DefaultButtonSetting Parent="CloneIDField" Button="btnClone" />
</mb:DefaultButtons>
</td></tr></table>
</form>
</body>
</html>
