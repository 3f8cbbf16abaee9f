<%@ Page AutoEventWireup="false" Inherits="configuration_Diagnostics" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Diagnostics</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Diagnostics</h1>
<ul>
<li><a href="eventviewer.aspx">Event Log</a></li>
<li><a href="Configuration_appsettings.aspx">Application Settings</a></li>
<li><a href="serverOptions.aspx">Server Options</a></li>
<li><a href="security.aspx">Security Settings</a></li>
</ul>
<p><bvc:PageTimerControl ID="PageTimerControl1" runat="server" /></p>
</td></tr></table>
</form>
</body>
</html>
