<%@ Page AutoEventWireup="false" Inherits="configuration_display" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Display Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Display Settings</h1>
</td></tr></table>
</form>
</body>
</html>
