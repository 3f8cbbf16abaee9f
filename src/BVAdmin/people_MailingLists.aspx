<%@ Page AutoEventWireup="false" Inherits="Users_MailingLists" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Mailing Lists</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Mailing Lists</h1>
<p>New List: <asp:TextBox ID="NewGroupName" runat="server" />
<asp:CheckBox ID="chkPrivate" runat="server" Text="Private" />
<asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Add List" /></p>
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="NewGroupName" Button="ImageButton1" />
</mb:DefaultButtons>
<p><asp:Label ID="CountLabel" runat="server" /></p>
<asp:DataGrid ID="dgLists" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="Name" HeaderText="Name" />
<asp:TemplateColumn HeaderText="Private" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" />
<asp:BoundColumn DataField="Private" Visible="false" />
<asp:ButtonColumn CommandName="Update" Text="Send" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
