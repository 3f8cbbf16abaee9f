<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_UPS_thanks" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>UPS Registration Complete</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>UPS Registration Complete</h1>
<p>Thank you. The store is now registered for the UPS online tools.</p>
<p><asp:ImageButton ID="btnContinue" runat="server" AlternateText="Continue" /></p>
</td></tr></table>
</form>
</body>
</html>
