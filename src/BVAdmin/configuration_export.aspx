<%@ Page AutoEventWireup="false" Inherits="configuration_export" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Export</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Export</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:CheckBox ID="chkCategories" runat="server" Text="Categories" /><br />
<asp:CheckBox ID="chkProducts" runat="server" Text="Products" /><br />
<asp:CheckBox ID="chkProductTypes" runat="server" Text="Product Types" /><br />
<asp:CheckBox ID="chkManufacturers" runat="server" Text="Manufacturers" /><br />
<asp:CheckBox ID="chkVendors" runat="server" Text="Vendors" /><br />
<asp:CheckBox ID="chkSales" runat="server" Text="Sales" /><br />
<asp:CheckBox ID="chkDiscounts" runat="server" Text="Discounts" /><br />
<asp:CheckBox ID="chkOrders" runat="server" Text="Orders" /><br />
<asp:CheckBox ID="chkUsers" runat="server" Text="Users" /><br />
<asp:CheckBox ID="chkAffiliates" runat="server" Text="Affiliates" /><br />
<asp:CheckBox ID="chkMailingLists" runat="server" Text="Mailing Lists" /><br />
<asp:CheckBox ID="chkSiteContent" runat="server" Text="Site Content" /><br />
<asp:CheckBox ID="chkSiteSettings" runat="server" Text="Site Settings" /></p>
<p><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Export" /></p>
<p><asp:TextBox ID="OutputField" runat="server" TextMode="MultiLine" Rows="20" Columns="100" /></p>
</td></tr></table>
</form>
</body>
</html>
