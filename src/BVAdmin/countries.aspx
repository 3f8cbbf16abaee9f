<%@ Page AutoEventWireup="false" Inherits="configuration_countries" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Countries</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Countries</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnSaveChanges" runat="server" AlternateText="Save Changes" /></p>
<asp:DataGrid ID="dgCountries" runat="server" AutoGenerateColumns="false" DataKeyField="Code" AllowPaging="true" PageSize="50" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Active">
<ItemTemplate><asp:CheckBox ID="chkActive" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="DisplayName" HeaderText="Country" />
<asp:BoundColumn DataField="Code" HeaderText="Code" />
<asp:BoundColumn DataField="ISOCode" HeaderText="ISO Code" />
<asp:HyperLinkColumn Text="Regions" DataNavigateUrlField="Code" DataNavigateUrlFormatString="countries_regions.aspx?countryid={0}" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
