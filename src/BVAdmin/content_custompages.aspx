<%@ Page AutoEventWireup="false" Inherits="content_custompages" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Custom Pages</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Custom Pages</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="Name" HeaderText="Page" />
<asp:BoundColumn DataField="MenuName" HeaderText="Menu Name" />
<asp:HyperLinkColumn Text="View" DataNavigateUrlField="ID" DataNavigateUrlFormatString="../custom.aspx?id={0}" Target="_blank" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this page?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnAddNewPage" runat="server" AlternateText="Add New Page" /></p>
</td></tr></table>
</form>
</body>
</html>
