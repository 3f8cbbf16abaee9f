<%@ Page AutoEventWireup="false" Inherits="configuration_inventory" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Inventory Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Inventory Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Inventory</h2>
<p><asp:CheckBox ID="chkDisableInventory" runat="server" Text="Disable inventory tracking" /><br />
<asp:CheckBox ID="chkDisableStrictInventory" runat="server" Text="Disable strict inventory (don't hold stock for items in carts)" /></p>
<h2>Low Stock Report</h2>
<table>
<tr><td>E-mail report to</td><td><asp:TextBox ID="InventoryLowEmailField" runat="server" Columns="40" />
<asp:ImageButton ID="btnSendNow" runat="server" AlternateText="Send Report Now" CausesValidation="false" /></td></tr>
<tr><td>Send report every</td><td><asp:TextBox ID="InventoryLowHoursField" runat="server" Columns="5" /> hours
<asp:RequiredFieldValidator ID="Requiredfieldvalidator8" runat="server" ControlToValidate="InventoryLowHoursField" ErrorMessage="Please enter the report interval" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
<p><asp:Label ID="lblCleanUp" runat="server" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
