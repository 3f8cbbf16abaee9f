<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_USPS" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>US Postal Service Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>US Postal Service Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>User Name</td><td><asp:TextBox ID="USPSUsername" runat="server" /></td></tr>
<tr><td>Password</td><td><asp:TextBox ID="USPSPassword" runat="server" /></td></tr>
<tr><td>Server</td><td><asp:TextBox ID="USPSServer" runat="server" Columns="60" /></td></tr>
<tr><td>Tracking URL</td><td><asp:TextBox ID="inURL_USPS" runat="server" Columns="60" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
