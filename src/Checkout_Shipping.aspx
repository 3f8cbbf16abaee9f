<%@ Page AutoEventWireup="false" Inherits="checkout_shipping" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<%@ Register TagPrefix="uc" TagName="PromotionalCode" Src="PromotionalCode.ascx" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<table width="100%"><tr>
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /></td>
<td valign="top" width="100%">
<h1>Checkout: Shipping and Payment</h1>
<asp:Label ID="WelcomeDescription" runat="server" />
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Panel ID="pnlShipping" runat="server">
<h2>Shipping Method</h2>
<asp:RadioButtonList ID="ShipMethodsList" runat="server" />
<asp:Panel ID="pnlUPSCopyright" runat="server">
UPS, the UPS brand mark and the color brown are trademarks of United Parcel Service of America, Inc. All rights reserved.
</asp:Panel>
</asp:Panel>
<uc:PromotionalCode ID="PromotionalCode1" runat="server" />
<asp:Panel ID="pnlGiftCertificate" runat="server">
<h2>Gift Certificates</h2>
Gift certificate number: <asp:TextBox ID="GiftCertificateField" runat="server" Columns="20" />
<asp:ImageButton ID="btnAddCertificate" runat="server" AlternateText="Add Gift Certificate" CausesValidation="false" />
</asp:Panel>
<p><asp:Label ID="lblAmountRemaining" runat="server" /></p>
<h2>Payment Method</h2>
<table>
<tr id="trCreditCard" runat="server"><td valign="top"><asp:RadioButton ID="rbCreditCard" runat="server" GroupName="PaymentMethod" Text="Credit Card" /></td>
<td valign="top">
<asp:Image ID="logoVisa" runat="server" ImageUrl="~/images/blank.gif" AlternateText="Visa" />
<asp:Image ID="logoMasterCard" runat="server" ImageUrl="~/images/blank.gif" AlternateText="MasterCard" />
<asp:Image ID="logoDiscover" runat="server" ImageUrl="~/images/blank.gif" AlternateText="Discover" />
<asp:Image ID="logoAmex" runat="server" ImageUrl="~/images/blank.gif" AlternateText="American Express" />
<asp:Image ID="logoDinersClub" runat="server" ImageUrl="~/images/blank.gif" AlternateText="Diners Club" />
<table>
<tr><td>Card Type</td><td><bvc:SelectDropDownList ID="lstCardType" runat="server" /></td></tr>
<tr><td>Card Number</td><td><asp:TextBox ID="inCCCardNumber" runat="server" Columns="25" /></td></tr>
<tr><td>Expiration Date</td><td><bvc:SelectDropDownList ID="ExpMonthField" runat="server" /> / <bvc:SelectDropDownList ID="ExpYearField" runat="server" /></td></tr>
<tr><td>Security Code</td><td><asp:TextBox ID="inCVV" runat="server" Columns="4" /> <a href="cvv.aspx" target="_blank">What is this?</a></td></tr>
<tr><td>Name on Card</td><td><asp:TextBox ID="inCCNameOnCard" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valNameOnCard" runat="server" ControlToValidate="inCCNameOnCard" ErrorMessage="Please enter the name on the card" Display="Dynamic" /></td></tr>
</table>
</td></tr>
<tr id="trPayPal" runat="server"><td valign="top"><asp:RadioButton ID="rbPayPal" runat="server" GroupName="PaymentMethod" Text="PayPal" /></td><td valign="top"><asp:Label ID="lblPayPalDescription" runat="server" /></td></tr>
<tr id="trPurchaseOrder" runat="server"><td valign="top"><asp:RadioButton ID="rbPurchaseOrder" runat="server" GroupName="PaymentMethod" Text="Purchase Order" /></td><td valign="top"><asp:Label ID="lblPurchaseOrderDescription" runat="server" /><br />Purchase order number: <asp:TextBox ID="PurchaseOrderField" runat="server" Columns="20" /></td></tr>
<tr id="trTelephone" runat="server"><td valign="top"><asp:RadioButton ID="rbTelephone" runat="server" GroupName="PaymentMethod" Text="Telephone" /></td><td valign="top"><asp:Label ID="lblTelephoneDescription" runat="server" /></td></tr>
<tr id="trEmail" runat="server"><td valign="top"><asp:RadioButton ID="rbEmail" runat="server" GroupName="PaymentMethod" Text="Email" /></td><td valign="top"><asp:Label ID="lblEmailDescription" runat="server" /></td></tr>
<tr id="trFax" runat="server"><td valign="top"><asp:RadioButton ID="rbFax" runat="server" GroupName="PaymentMethod" Text="Fax" /></td><td valign="top"><asp:Label ID="lblFaxDescription" runat="server" /></td></tr>
<tr id="trCheckByMail" runat="server"><td valign="top"><asp:RadioButton ID="rbCheck" runat="server" GroupName="PaymentMethod" Text="Check or Money Order" /></td><td valign="top"><asp:Label ID="lblCheckByMail" runat="server" /></td></tr>
</table>
<asp:ImageButton ID="btnContinue" runat="server" AlternateText="Continue" CausesValidation="false" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="GiftCertificateField" Button="btnAddCertificate" />
<mb:DefaultButtonSetting Parent="inCCCardNumber" Button="btnContinue" />
<mb:DefaultButtonSetting Parent="inCVV" Button="btnContinue" />
<mb:DefaultButtonSetting Parent="inCCNameOnCard" Button="btnContinue" />
<mb:DefaultButtonSetting Parent="PurchaseOrderField" Button="btnContinue" />
</mb:DefaultButtons>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
