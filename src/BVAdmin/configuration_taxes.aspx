<%@ Page AutoEventWireup="false" Inherits="configuration_taxes" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Taxes</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Taxes</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnAddTax" runat="server" AlternateText="Add New Tax" /></p>
<asp:DataGrid ID="dgTaxes" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" PageSize="20" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Country">
<ItemTemplate><asp:Label ID="CountryInfo" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="State/Region">
<ItemTemplate><asp:Label ID="RegionInfo" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Zip/Postal Code">
<ItemTemplate><asp:Label ID="PostalCodeInfo" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Tax Class">
<ItemTemplate><asp:Label ID="TaxTypeInfo" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Rate">
<ItemTemplate><asp:Label ID="RateInfo" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
