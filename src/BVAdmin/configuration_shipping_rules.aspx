<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_rules" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Shipping Rate Services</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Shipping Rate Services</h1>
<p><asp:Label ID="lblError" runat="server" />
<asp:Label ID="lblResponse" runat="server" /></p>
<h2>Rate Service Addresses</h2>
<table>
<tr><td align="right">US Postal:</td><td><asp:TextBox ID="inURL_USPS" runat="server" Columns="50" /></td></tr>
<tr><td align="right">UPS:</td><td><asp:TextBox ID="inURL_UPS" runat="server" Columns="50" /></td></tr>
<tr><td align="right">FedEx:</td><td><asp:TextBox ID="inURL_FedEx" runat="server" Columns="50" /></td></tr>
</table>
<h2>US Postal</h2>
<table>
<tr><td align="right">Username:</td><td><asp:TextBox ID="USPSUsername" runat="server" /></td></tr>
<tr><td align="right">Password:</td><td><asp:TextBox ID="USPSPassword" runat="server" /></td></tr>
<tr><td align="right">Server:</td><td><asp:TextBox ID="USPSServer" runat="server" Columns="50" /></td></tr>
</table>
<h2>UPS</h2>
<table>
<tr><td align="right">License:</td><td><asp:TextBox ID="UPSLicense" runat="server" /><asp:Label ID="lblUPSLicense" runat="server" />
<asp:ImageButton ID="btnUPSLicense" runat="server" AlternateText="Apply for a UPS License" OnClick="btnUPSLicense_OnClick" /></td></tr>
<tr><td align="right">Username:</td><td><asp:TextBox ID="UPSUsername" runat="server" /><asp:Label ID="lblUPSUsername" runat="server" /></td></tr>
<tr><td align="right">Password:</td><td><asp:TextBox ID="UPSPassword" runat="server" /><asp:Label ID="lblUPSPassword" runat="server" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnUPSRegister" runat="server" AlternateText="Register with UPS" OnClick="btnUPSRegister_OnClick" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
