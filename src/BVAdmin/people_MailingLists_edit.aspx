<%@ Page AutoEventWireup="false" Inherits="Users_MailingLists_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="UserPicker" Src="UserPicker.ascx" %>
<html>
<head runat="server"><title>Edit Mailing List</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Mailing List</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>Name: <asp:TextBox ID="NameField" runat="server" Columns="40" />
<asp:CheckBox ID="chkPrivate" runat="server" Text="Private" /></p>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="NameField" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="NameField" Button="SaveInfoButton" />
</mb:DefaultButtons>
<h2>Members</h2>
<table>
<tr><td valign="top"><asp:ListBox ID="MemberList" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="RemoveButton" runat="server" AlternateText="Remove Selected Members" /></td>
<td valign="top"><uc:UserPicker ID="UserPicker1" runat="server" /><br />
<asp:ImageButton ID="AddButton" runat="server" AlternateText="Add Selected Users" /></td></tr>
</table>
<p><asp:ImageButton ID="btnBackToList" runat="server" AlternateText="Back To List" />
<asp:ImageButton ID="SaveInfoButton" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
