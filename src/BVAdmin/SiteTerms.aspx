<%@ Page AutoEventWireup="false" Inherits="configuration_SiteTerms" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Site Terms</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Site Terms</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>New Term: <asp:TextBox ID="NewTermField" runat="server" Columns="25" />
Value: <asp:TextBox ID="NewTermValueField" runat="server" Columns="40" />
<asp:ImageButton ID="btnNew" runat="server" AlternateText="Add New Term" /></p>
<asp:DataGrid ID="dgItems" runat="server" AutoGenerateColumns="false" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Term">
<ItemTemplate><asp:Label ID="SiteTermLabel" runat="server" Text='<%# Eval("SiteTerm") %>' /></ItemTemplate>
<EditItemTemplate><asp:Label ID="SiteTermLabel" runat="server" Text='<%# Eval("SiteTerm") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Value">
<ItemTemplate><asp:Label ID="TermValueLabel" runat="server" Text='<%# Eval("SiteTermValue") %>' /></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="EditTermValueField" runat="server" Columns="50" Text='<%# Eval("SiteTermValue") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this term?" /></ItemTemplate>
<EditItemTemplate><asp:ImageButton ID="UpdateButton" runat="server" CommandName="Update" AlternateText="Update" />
<asp:ImageButton ID="CancelButton" runat="server" CommandName="Cancel" AlternateText="Cancel" /></EditItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
