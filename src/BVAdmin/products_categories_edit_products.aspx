<%@ Page AutoEventWireup="false" Inherits="products_categories_edit_products" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Category Products</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Products in <asp:Label ID="lblCategoryName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" />
<table>
<tr>
<td valign="top">
<h2>Products in this category</h2>
<asp:ListBox ID="lstSelected" runat="server" Rows="15" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnRemove" runat="server" AlternateText="Remove Selected Products" />
</td>
<td valign="top">
<h2>Add products</h2>
<uc:ProductPicker ID="ProductPicker1" runat="server" /><br />
<asp:ImageButton ID="btnAdd" runat="server" AlternateText="Add Selected Products" />
</td>
</tr>
</table>
<p><asp:ImageButton ID="CancelButton" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="SaveButton" runat="server" AlternateText="Save Changes" /></p>
</form>
</body>
</html>
