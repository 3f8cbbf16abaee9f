<%@ Page AutoEventWireup="false" Inherits="Users_MailingLists_Send" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Send To Mailing List</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Send To Mailing List: <asp:Label ID="lblListName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>From:</td><td><asp:TextBox ID="FromField" runat="server" Columns="40" /></td></tr>
<tr><td>Subject:</td><td><asp:TextBox ID="SubjectField" runat="server" Columns="60" /></td></tr>
<tr><td valign="top">Message:</td><td><asp:TextBox ID="BodyField" runat="server" TextMode="MultiLine" Rows="15" Columns="70" /><br />
<asp:CheckBox ID="chkHtml" runat="server" Text="Send as HTML" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnBackToList" runat="server" AlternateText="Back To List" />
<asp:ImageButton ID="btnSend" runat="server" AlternateText="Send" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
