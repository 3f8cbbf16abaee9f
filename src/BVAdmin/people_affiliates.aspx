<%@ Page AutoEventWireup="false" Inherits="Users_Affiliates" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Affiliates</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Affiliates</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnAddNew" runat="server" AlternateText="Add New Affiliate" /></p>
<p><asp:Label ID="lblResponse" runat="server" /></p>
<asp:DataGrid ID="dgCategoriesList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3" AllowPaging="true" PageSize="20">
<Columns>
<asp:BoundColumn DataField="DisplayName" HeaderText="Affiliate" />
<asp:BoundColumn DataField="WebSiteURL" HeaderText="Web Site" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this affiliate?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
<PagerStyle Mode="NumericPages" />
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
