<%@ Page AutoEventWireup="false" Inherits="discounts_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Edit Discount</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Discount</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Applies To:</td><td><bvc:SelectDropDownList ID="lstApplyTo" runat="server" AutoPostBack="true">
<asp:ListItem Value="1">Entire Order</asp:ListItem>
<asp:ListItem Value="2">Selected Products</asp:ListItem>
<asp:ListItem Value="3">Shipping</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr id="trShipMethod" runat="server"><td>Shipping Method:</td><td><bvc:SelectDropDownList ID="lstShipMethodID" runat="server" /></td></tr>
<tr><td>Amount:</td><td><asp:TextBox ID="AmountField" runat="server" Columns="10" />
<bvc:SelectDropDownList ID="lstAmountType" runat="server">
<asp:ListItem Value="1">Amount</asp:ListItem>
<asp:ListItem Value="2">Percent</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Start Date:</td><td><bvc:DropdownDate ID="StartDateField" runat="server" /></td></tr>
<tr><td>End Date:</td><td><bvc:DropdownDate ID="EndDateField" runat="server" /></td></tr>
<tr><td>Minimum Quantity:</td><td><asp:TextBox ID="QualifyQtyField" runat="server" Columns="10" /></td></tr>
<tr><td>Minimum Order Total:</td><td><asp:TextBox ID="QualifyTotalField" runat="server" Columns="10" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkRequiredCoupon" runat="server" Text="Requires Coupon Code" /></td></tr>
<tr><td>Coupon Code:</td><td><asp:TextBox ID="CouponCodeField" runat="server" Columns="20" /></td></tr>
<tr><td>Max Uses Per Customer:</td><td><asp:TextBox ID="MaxUsesPerCustomerField" runat="server" Columns="10" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkExclusiveOffer" runat="server" Text="Exclusive Offer (not combined with other coupons)" /></td></tr>
<tr id="trProducts" runat="server"><td valign="top">Products:</td><td>
<table><tr><td valign="top"><asp:ListBox ID="inProducts" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDelProducts" runat="server" AlternateText="Remove Selected Products" /></td>
<td valign="top"><uc:ProductPicker ID="ProductPicker1" runat="server" /><br />
<asp:ImageButton ID="btnAddProducts" runat="server" AlternateText="Add Selected Products" /></td></tr></table>
</td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</form>
</body>
</html>
