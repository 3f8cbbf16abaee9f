<%@ Page AutoEventWireup="false" Inherits="orders_receivepayment" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Receive Payment</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Receive Payment: Order <asp:Label ID="lblOrderNumber" runat="server" /> <asp:Label ID="StatusField" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table width="100%">
<tr id="trWarning" runat="server"><td colspan="2">Warning: this page is not on a secure (SSL) connection. Card numbers entered here are sent unencrypted.</td></tr>
<tr><td valign="top" width="50%">
<h2>Payment Status</h2>
<asp:Label ID="lblPaymentStatus" runat="server" />
<h2>Action</h2>
<table>
<tr><td align="right">Action:</td><td><bvc:SelectDropDownList ID="CreditCardActionList" runat="server" AutoPostBack="true">
<asp:ListItem Value="0">- Select an Action -</asp:ListItem>
<asp:ListItem Value="1">Charge Credit Card</asp:ListItem>
<asp:ListItem Value="2">Authorize Credit Card</asp:ListItem>
<asp:ListItem Value="3">Capture Authorized Credit Card</asp:ListItem>
<asp:ListItem Value="4">Refund Credit Card</asp:ListItem>
<asp:ListItem Value="99">Void Credit Card Transaction</asp:ListItem>
<asp:ListItem Value="5">Receive Check/Money Order</asp:ListItem>
<asp:ListItem Value="6">Refund Check/Money Order</asp:ListItem>
<asp:ListItem Value="7">Receive Other Payment</asp:ListItem>
<asp:ListItem Value="8">Refund Other Payment</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Amount:</td><td><asp:TextBox ID="AmountField" runat="server" Columns="10" /></td></tr>
</table>
<asp:Panel ID="pnlCheck" runat="server">
<table>
<tr><td align="right">Check Number:</td><td><asp:TextBox ID="CheckNumberField" runat="server" Columns="15" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlOther" runat="server">
<table>
<tr><td align="right">Payment Type:</td><td><asp:DropDownList ID="OtherPaymentTypeField" runat="server">
<asp:ListItem Value="9">Cash</asp:ListItem>
<asp:ListItem Value="4">Purchase Order</asp:ListItem>
<asp:ListItem Value="2">Gift Certificate</asp:ListItem>
<asp:ListItem Value="3">PayPal</asp:ListItem>
<asp:ListItem Value="0">Other</asp:ListItem>
</asp:DropDownList></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlCreditCard" runat="server">
<h3>Card</h3>
<table>
<tr><td align="right">Card Type:</td><td><bvc:SelectDropDownList ID="CCCardTypeField" runat="server" /></td></tr>
<tr><td align="right">Card Number:</td><td><asp:TextBox ID="CCCardNumberField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Expires:</td><td><bvc:SelectDropDownList ID="CCExpMonthField" runat="server">
<asp:ListItem Value="1">01</asp:ListItem>
<asp:ListItem Value="2">02</asp:ListItem>
<asp:ListItem Value="3">03</asp:ListItem>
<asp:ListItem Value="4">04</asp:ListItem>
<asp:ListItem Value="5">05</asp:ListItem>
<asp:ListItem Value="6">06</asp:ListItem>
<asp:ListItem Value="7">07</asp:ListItem>
<asp:ListItem Value="8">08</asp:ListItem>
<asp:ListItem Value="9">09</asp:ListItem>
<asp:ListItem Value="10">10</asp:ListItem>
<asp:ListItem Value="11">11</asp:ListItem>
<asp:ListItem Value="12">12</asp:ListItem>
</bvc:SelectDropDownList> / <bvc:SelectDropDownList ID="CCExpYearField" runat="server" /></td></tr>
<tr><td align="right">Card Holder:</td><td><asp:TextBox ID="CCHolderField" runat="server" Columns="25" /></td></tr>
<tr><td align="right">Security Code:</td><td><asp:TextBox ID="CCCodeField" runat="server" Columns="5" /></td></tr>
<tr><td align="right">Original Transaction:</td><td><asp:TextBox ID="CCOriginalTransactionField" runat="server" Columns="25" /></td></tr>
<tr><td align="right">E-mail:</td><td><asp:TextBox ID="CCEmailField" runat="server" Columns="25" /></td></tr>
<tr><td align="right">Order Number:</td><td><asp:TextBox ID="CCOrderNumberField" runat="server" Columns="15" /></td></tr>
<tr><td align="right">Reference Number:</td><td><asp:TextBox ID="CCReferenceNumberField" runat="server" Columns="15" /></td></tr>
</table>
<h3>Billing Address</h3>
<table>
<tr><td align="right">Company:</td><td><asp:TextBox ID="CCBillCompanyField" runat="server" Columns="25" /></td></tr>
<tr><td align="right">First Name:</td><td><asp:TextBox ID="CCBillFirstNameField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Middle Initial:</td><td><asp:TextBox ID="CCBillMiddleInitialField" runat="server" Columns="2" /></td></tr>
<tr><td align="right">Last Name:</td><td><asp:TextBox ID="CCBillLastNameField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Address:</td><td><asp:TextBox ID="CCBillAddress1Field" runat="server" Columns="25" /></td></tr>
<tr><td align="right"></td><td><asp:TextBox ID="CCBillAddress2Field" runat="server" Columns="25" /></td></tr>
<tr><td align="right">City:</td><td><asp:TextBox ID="CCBillCityField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">State:</td><td><asp:TextBox ID="CCBillStateField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Postal Code:</td><td><asp:TextBox ID="CCBillPostalCodeField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Country:</td><td><bvc:SelectDropDownList ID="CCBillCountryField" runat="server" /></td></tr>
<tr><td align="right">Phone:</td><td><asp:TextBox ID="CCBillPhoneField" runat="server" Columns="15" /></td></tr>
</table>
<h3>Shipping Address</h3>
<table>
<tr><td align="right">Company:</td><td><asp:TextBox ID="CCShipCompanyField" runat="server" Columns="25" /></td></tr>
<tr><td align="right">First Name:</td><td><asp:TextBox ID="CCShipFirstNameField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Middle Initial:</td><td><asp:TextBox ID="CCShipMiddleInitialField" runat="server" Columns="2" /></td></tr>
<tr><td align="right">Last Name:</td><td><asp:TextBox ID="CCShipLastNameField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Address:</td><td><asp:TextBox ID="CCShipAddress1Field" runat="server" Columns="25" /></td></tr>
<tr><td align="right"></td><td><asp:TextBox ID="CCShipAddress2Field" runat="server" Columns="25" /></td></tr>
<tr><td align="right">City:</td><td><asp:TextBox ID="CCShipCityField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">State:</td><td><asp:TextBox ID="CCShipStateField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Postal Code:</td><td><asp:TextBox ID="CCShipPostalCodeField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Country:</td><td><bvc:SelectDropDownList ID="CCShipCountryField" runat="server" /></td></tr>
<tr><td align="right">Phone:</td><td><asp:TextBox ID="CCShipPhoneField" runat="server" Columns="15" /></td></tr>
</table>
</asp:Panel>
<p><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Back" />
<asp:ImageButton ID="btnSubmit2" runat="server" AlternateText="Process Payment" /></p>
</td>
<td valign="top" width="50%">
<h2>Payment History</h2>
<asp:DataList ID="dlPayments" runat="server" DataKeyField="ID">
<ItemTemplate><asp:Label ID="lblPaymentHistory" runat="server" />
<mb:ConfirmedImageButton ID="btnDeletePayment" runat="server" CommandName="Delete" AlternateText="Delete Payment" Message="Delete this payment record?" /><hr /></ItemTemplate>
</asp:DataList>
</td></tr>
</table>
<h2>Items</h2>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="false">
<ItemTemplate>Package <%# Eval("ID") %> <%# Eval("ShippingMethodName") %>
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Item" />
<asp:BoundColumn HeaderText="Price" />
<asp:BoundColumn DataField="Qty" HeaderText="Quantity" />
<asp:BoundColumn HeaderText="Total" />
</Columns>
</asp:DataGrid></ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Item" />
<asp:BoundColumn HeaderText="Price" />
<asp:BoundColumn DataField="Qty" HeaderText="Quantity" />
<asp:BoundColumn HeaderText="Total" />
</Columns>
</asp:DataGrid>
<h2>Notes</h2>
<asp:DataGrid ID="dgNotes" runat="server" AutoGenerateColumns="false" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="AuditDate" HeaderText="Date" />
<asp:BoundColumn DataField="Note" HeaderText="Note" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
