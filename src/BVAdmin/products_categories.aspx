<%@ Page AutoEventWireup="false" Inherits="products_categories" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Categories</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Categories <asp:Label ID="CurrentCategoryName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>Parent: <asp:LinkButton ID="lnkParent" runat="server" /></p>
<table>
<tr>
<td valign="top">
<h2>Categories at this level</h2>
<asp:ListBox ID="lstCurrent" runat="server" Rows="12" AutoPostBack="true" DataTextField="Name" DataValueField="ID" /><br />
<asp:ImageButton ID="btnUp" runat="server" AlternateText="Move Up" />
<asp:ImageButton ID="btnDown" runat="server" AlternateText="Move Down" />
<asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit Category" />
<asp:ImageButton ID="btnDelete" runat="server" AlternateText="Delete Category" /><br />
<asp:TextBox ID="CategoryNameField" runat="server" Text="New Category" />
<asp:ImageButton ID="NewRootCategoryButton" runat="server" AlternateText="Add Category At This Level" />
</td>
<td valign="top">
<h2>Sub Categories</h2>
<asp:ListBox ID="lstSubs" runat="server" Rows="12" AutoPostBack="true" DataTextField="Name" DataValueField="ID" /><br />
<asp:TextBox ID="SubCategoryField" runat="server" Text="New Category" />
<asp:ImageButton ID="btnNewSub" runat="server" AlternateText="Add Sub Category" />
</td>
</tr>
</table>
</form>
</body>
</html>
