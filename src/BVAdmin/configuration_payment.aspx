<%@ Page AutoEventWireup="false" Inherits="configuration_payment" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Payment Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Payment Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Credit Cards</h2>
<p><asp:CheckBox ID="chkCreditCardAllowed" runat="server" Text="Accept credit cards" /></p>
<p>Accepted cards</p>
<asp:CheckBoxList ID="lstCards" runat="server" />
<p><asp:CheckBox ID="chkRequireCVV" runat="server" Text="Require the card security code (CVV)" /></p>
<p>Charge cards</p>
<asp:RadioButtonList ID="ChargeAtCheckout" runat="server">
<asp:ListItem Value="True">At checkout</asp:ListItem>
<asp:ListItem Value="False">When the order is processed</asp:ListItem>
</asp:RadioButtonList>
<p>Instructions<br /><asp:TextBox ID="InstructionsCreditCard" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></p>
<p><asp:ImageButton ID="btnSelectCCProcessor" runat="server" AlternateText="Select Credit Card Processor" /></p>
<h2>PayPal</h2>
<p><asp:CheckBox ID="chkPayPalAllowed" runat="server" Text="Accept PayPal" /></p>
<table>
<tr><td>PayPal account (email)</td><td><asp:TextBox ID="PayPalUsername" runat="server" Columns="40" /></td></tr>
<tr><td>Item description</td><td><asp:TextBox ID="PayPalItemDescription" runat="server" Columns="40" /></td></tr>
<tr><td>Currency</td><td><bvc:SelectDropDownList ID="PayPalCurrencyCodeField" runat="server">
<asp:ListItem Value="USD">U.S. Dollar (USD)</asp:ListItem>
<asp:ListItem Value="CAD">Canadian Dollar (CAD)</asp:ListItem>
<asp:ListItem Value="EUR">Euro (EUR)</asp:ListItem>
<asp:ListItem Value="GBP">Pound Sterling (GBP)</asp:ListItem>
<asp:ListItem Value="JPY">Japanese Yen (JPY)</asp:ListItem>
<asp:ListItem Value="AUD">Australian Dollar (AUD)</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionPayPal" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsPaypal" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
</table>
<h2>Other Payment Methods</h2>
<table>
<tr><td colspan="2"><asp:CheckBox ID="chkPurchaseOrder" runat="server" Text="Accept purchase orders" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionPurchaseOrder" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsPurchaseOrder" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkCheck" runat="server" Text="Accept checks and money orders" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionCheck" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsCheck" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkTelephone" runat="server" Text="Accept payment by telephone" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionTelephone" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsTelephone" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkEmail" runat="server" Text="Accept payment by email" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionEmail" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsEmail" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td colspan="2"><asp:CheckBox ID="chkFax" runat="server" Text="Accept payment by fax" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="DescriptionFax" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:TextBox ID="InstructionsFax" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
