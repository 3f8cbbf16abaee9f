<%@ Page AutoEventWireup="false" Inherits="configuration_security" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Security Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Security Settings</h1>
<bvc:WebPageMessage ID="WebPageMessage1" runat="server" />
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Standard Site URL:</td><td><asp:TextBox ID="inSiteStandardRoot" runat="server" Columns="50" /></td></tr>
<tr><td>Secure Site URL:</td><td><asp:TextBox ID="inSiteSecureRoot" runat="server" Columns="50" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkSSL" runat="server" Text="Use SSL for checkout" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkSSLForAdmin" runat="server" Text="Use SSL for the admin area" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inSiteStandardRoot" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="inSiteStandardRoot" Button="btnSave" />
<mb:DefaultButtonSetting Parent="inSiteSecureRoot" Button="btnSave" />
</mb:DefaultButtons>
</td></tr></table>
</form>
</body>
</html>
