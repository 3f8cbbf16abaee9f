<%@ Page AutoEventWireup="false" Inherits="content_metatags" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Meta Tags</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inKeywords" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server" />
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Meta Tags</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<table>
<tr><td align="right" valign="top">Keywords:</td><td><asp:TextBox ID="inKeywords" runat="server" TextMode="MultiLine" Rows="4" Columns="60" /></td></tr>
<tr><td align="right" valign="top">Description:</td><td><asp:TextBox ID="inDescription" runat="server" TextMode="MultiLine" Rows="4" Columns="60" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
