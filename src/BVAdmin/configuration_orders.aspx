<%@ Page AutoEventWireup="false" Inherits="configuration_orders" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Order Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Order Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Order Notification</h2>
<p><asp:CheckBox ID="chkSendMail" runat="server" Text="E-mail new orders to" />
<asp:TextBox ID="inSendMailTo" runat="server" Columns="40" /><br />
<asp:CheckBox ID="chkAutoEmailStatusChanges" runat="server" Text="E-mail customers when order status changes" /><br />
<asp:CheckBox ID="chkEmailDropShipperOnAuthorization" runat="server" Text="E-mail drop shippers when payment is authorized" /></p>
<h2>Order Numbers</h2>
<table>
<tr><td>Last order number</td><td><asp:TextBox ID="LastOrderNumber" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="LastOrderNumber" ErrorMessage="Please enter the last order number" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Order number step, low</td><td><asp:TextBox ID="OrderNumberStepLow" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="OrderNumberStepLow" ErrorMessage="Please enter the low order number step" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Order number step, high</td><td><asp:TextBox ID="OrderNumberStepHigh" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="OrderNumberStepHigh" ErrorMessage="Please enter the high order number step" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
<h2>Checkout</h2>
<p><asp:CheckBox ID="chkCheckoutShowSpecialInstructions" runat="server" Text="Show special instructions at checkout" /><br />
<asp:CheckBox ID="chkAllowFreeOrders" runat="server" Text="Allow free orders" /><br />
<asp:CheckBox ID="chkAllowMultipleShippingAddresses" runat="server" Text="Allow multiple shipping addresses" /><br />
<asp:CheckBox ID="chkMergeCartItems" runat="server" Text="Merge identical cart items" /></p>
<h2>Order Limits</h2>
<table>
<tr><td>Minimum quantity</td><td><asp:TextBox ID="OrderMinimumQuantityField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator4" runat="server" ControlToValidate="OrderMinimumQuantityField" ErrorMessage="Please enter the minimum quantity" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Maximum quantity</td><td><asp:TextBox ID="OrderLimitQuantityField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator5" runat="server" ControlToValidate="OrderLimitQuantityField" ErrorMessage="Please enter the maximum quantity" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Minimum amount</td><td><asp:TextBox ID="OrderMinimumAmountField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator6" runat="server" ControlToValidate="OrderMinimumAmountField" ErrorMessage="Please enter the minimum amount" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Maximum amount</td><td><asp:TextBox ID="OrderLimitAmountField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator7" runat="server" ControlToValidate="OrderLimitAmountField" ErrorMessage="Please enter the maximum amount" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
<h2>Order Manager</h2>
<p>Default date range <bvc:SelectDropDownList ID="DefaultOrderManagerDateRangeField" runat="server">
<asp:ListItem Value="0">Today</asp:ListItem>
<asp:ListItem Value="1">Yesterday</asp:ListItem>
<asp:ListItem Value="2">This Week</asp:ListItem>
<asp:ListItem Value="3">Last Week</asp:ListItem>
<asp:ListItem Value="4">This Month</asp:ListItem>
<asp:ListItem Value="5">Last Month</asp:ListItem>
<asp:ListItem Value="6">Last 31 Days</asp:ListItem>
<asp:ListItem Value="7">This Year</asp:ListItem>
<asp:ListItem Value="8">Last Year</asp:ListItem>
<asp:ListItem Value="9">All</asp:ListItem>
</bvc:SelectDropDownList></p>
<h2>Clean Up</h2>
<table>
<tr><td>Run clean up every</td><td><asp:TextBox ID="CleanUpIntervalDaysField" runat="server" Columns="5" /> days
<asp:RequiredFieldValidator ID="Requiredfieldvalidator8" runat="server" ControlToValidate="CleanUpIntervalDaysField" ErrorMessage="Please enter the clean up interval" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Delete carts older than</td><td><asp:TextBox ID="CleanUpCartDaysField" runat="server" Columns="5" /> days
<asp:RequiredFieldValidator ID="Requiredfieldvalidator9" runat="server" ControlToValidate="CleanUpCartDaysField" ErrorMessage="Please enter the cart age" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Delete card numbers older than</td><td><asp:TextBox ID="CleanUpCCDaysField" runat="server" Columns="5" /> days
<asp:RequiredFieldValidator ID="Requiredfieldvalidator10" runat="server" ControlToValidate="CleanUpCCDaysField" ErrorMessage="Please enter the card number age" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
<p><asp:Label ID="lblCleanUp" runat="server" /><br />
<asp:ImageButton ID="btnRunCartCleanup" runat="server" AlternateText="Run Cart Cleanup Now" CausesValidation="false" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
