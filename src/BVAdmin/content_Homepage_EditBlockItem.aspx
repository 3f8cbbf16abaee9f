<%@ Page AutoEventWireup="false" Inherits="content_Homepage_EditBlockItem" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Edit Block Item</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Block Item</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<bvc:WebPageMessage ID="WebPageMessage1" runat="server" />
<table id="tblNone" runat="server">
<tr><td>This block has no items to edit.</td></tr>
<tr><td><asp:ImageButton ID="btnOKNone" runat="server" AlternateText="OK" /></td></tr>
</table>
<table id="tblHtml" runat="server">
<tr><td>HTML</td></tr>
<tr><td><asp:TextBox ID="HtmlField" runat="server" TextMode="MultiLine" Rows="12" Columns="70" /></td></tr>
<tr><td><asp:ImageButton ID="btnCancelHtml" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOKHtml" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
<table id="tblCategory" runat="server">
<tr><td>Category</td></tr>
<tr><td><bvc:SelectDropDownList ID="lstCategory" runat="server" /></td></tr>
<tr><td><asp:ImageButton ID="btnCancelCategory" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOKCategory" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
<table id="tblProduct" runat="server">
<tr><td>Current product</td></tr>
<tr><td><asp:Label ID="lblProduct" runat="server" /></td></tr>
<tr><td>Choose the product(s)</td></tr>
<tr><td><uc:ProductPicker ID="ProductPicker1" runat="server" /></td></tr>
<tr><td><asp:ImageButton ID="btnCancelProduct" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOKProduct" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
