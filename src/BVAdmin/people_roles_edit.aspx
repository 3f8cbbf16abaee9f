<%@ Page AutoEventWireup="false" Inherits="Users_Groups_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="UserPicker" Src="UserPicker.ascx" %>
<html>
<head runat="server"><title>Edit Group</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Group</h1>
<h2>Members</h2>
<table>
<tr><td valign="top"><asp:ListBox ID="MemberList" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="RemoveButton" runat="server" AlternateText="Remove Selected Users" /></td>
<td valign="top"><uc:UserPicker ID="UserPicker1" runat="server" /><br />
<asp:ImageButton ID="AddButton" runat="server" AlternateText="Add Selected Users" /></td></tr>
</table>
<h2>Permissions</h2>
<asp:CheckBox ID="chk1" runat="server" Text="Site Manager" /><br />
<asp:CheckBox ID="chk2" runat="server" Text="User Manager" /><br />
<asp:CheckBox ID="chk1000" runat="server" Text="Fulfillment Manager" /><br />
<asp:CheckBox ID="chk2000" runat="server" Text="Product Manager" /><br />
<asp:CheckBox ID="chk3000" runat="server" Text="Order Manager" /><br />
<asp:CheckBox ID="chk4000" runat="server" Text="Security Administrator" /><br />
<asp:CheckBox ID="chk5000" runat="server" Text="Reporting Manager" /><br />
<asp:CheckBox ID="chk6000" runat="server" Text="Settings Manager" /><br />
<p><asp:ImageButton ID="btnBackToList" runat="server" AlternateText="Back To List" />
<asp:ImageButton ID="btnSaveChanges" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
