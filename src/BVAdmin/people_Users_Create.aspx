<%@ Page AutoEventWireup="false" Inherits="People_Users_Create" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>New User</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>New User</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Username (email)</td><td><asp:TextBox ID="inUsername" runat="server" Columns="40" /></td></tr>
<tr><td>Password</td><td><asp:TextBox ID="inPassword" runat="server" Columns="20" TextMode="Password" /></td></tr>
<tr><td>First Name</td><td><asp:TextBox ID="inFirstName" runat="server" Columns="30" /></td></tr>
<tr><td>Last Name</td><td><asp:TextBox ID="inLastName" runat="server" Columns="30" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Create User" /></p>
</td></tr></table>
</form>
</body>
</html>
