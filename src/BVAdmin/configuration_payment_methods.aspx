<%@ Page AutoEventWireup="false" Inherits="configuration_payment_methods" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Credit Card Processor</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Credit Card Processor</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>Select the processor that charges credit cards. The choice is saved when you select it.</p>
<asp:RadioButtonList ID="lstProcessorPlugins" runat="server" AutoPostBack="True" />
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Back to Payment Settings" /></p>
</td></tr></table>
</form>
</body>
</html>
