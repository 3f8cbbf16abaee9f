<%@ Page AutoEventWireup="false" Inherits="Users" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="UserPicker" Src="UserPicker.ascx" %>
<html>
<head runat="server"><title>Users</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Users</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="AddUserButton" runat="server" AlternateText="Add New User" /></p>
<uc:UserPicker ID="UserPicker1" runat="server" />
<p><asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit Selected User" />
<mb:ConfirmedImageButton ID="ConfirmedImageButton1" runat="server" AlternateText="Delete Selected Users" Message="Delete the selected users?" /></p>
</td></tr></table>
</form>
</body>
</html>
