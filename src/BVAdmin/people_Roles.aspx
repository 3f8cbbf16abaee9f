<%@ Page AutoEventWireup="false" Inherits="Users_Group" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Groups</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Groups</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>New Group: <asp:TextBox ID="NewGroupName" runat="server" />
<asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Add Group" /></p>
<p><asp:Label ID="GroupCountLabel" runat="server" /></p>
<asp:ListBox ID="lstRoles" runat="server" Rows="10" SelectionMode="Single" />
<p><asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit Group" />
<asp:ImageButton ID="btnDelete" runat="server" AlternateText="Delete Group" OnClientClick="return confirm('Delete this group?');" /></p>
</td></tr></table>
</form>
</body>
</html>
