<%@ Control AutoEventWireup="false" Inherits="Invoice" %>
<p><asp:Image ID="StoreLogo" runat="server" AlternateText="Store Logo" /><br /><asp:Label ID="StoreAddress" runat="server" /></p>
<h2>Invoice for Order <asp:Label ID="lblOrderNumber" runat="server" /></h2>
<table>
<tr><td valign="top">Placed</td><td><asp:Label ID="TimeOfOrderField" runat="server" /></td></tr>
<tr><td valign="top">User</td><td><asp:Label ID="UsernameField" runat="server" /></td></tr>
<tr><td valign="top">Bill To</td><td><asp:Label ID="BillingAddressField" runat="server" /></td></tr>
<tr><td valign="top">Payment</td><td><asp:Label ID="PaymentMethodField" runat="server" /><asp:Label ID="PaymentInfoField" runat="server" /></td></tr>
<tr><td valign="top">Coupons</td><td><asp:Label ID="CouponField" runat="server" /></td></tr>
<tr><td valign="top">Instructions</td><td><asp:Label ID="lblInstructions" runat="server" /></td></tr>
</table>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="false">
<ItemTemplate>
<p>Ship To<br /><asp:Label ID="PackageShipAddress" runat="server" /></p>
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn HeaderText="SKU" DataField="ProductID" />
<asp:BoundColumn HeaderText="Item" DataField="DisplayName" />
<asp:BoundColumn HeaderText="Price" DataField="AdjustedSitePrice" />
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="Total" DataField="LineTotal" />
</Columns>
</asp:DataGrid>
</ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn HeaderText="SKU" DataField="ProductID" />
<asp:BoundColumn HeaderText="Item" DataField="DisplayName" />
<asp:BoundColumn HeaderText="Price" DataField="AdjustedSitePrice" />
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="Total" DataField="LineTotal" />
</Columns>
</asp:DataGrid>
<table>
<tr><td>Sub Total</td><td><asp:Label ID="SubTotalField" runat="server" /></td></tr>
<tr><td>Tax</td><td><asp:Label ID="TaxTotalField" runat="server" /></td></tr>
<tr><td>Shipping</td><td><asp:Label ID="ShippingTotalField" runat="server" /></td></tr>
<tr><td>Handling</td><td><asp:Label ID="HandlingTotalField" runat="server" /></td></tr>
<tr><td>Gift Wrapping</td><td><asp:Label ID="GiftWrappingTotalField" runat="server" /></td></tr>
<tr><td>Grand Total</td><td><asp:Label ID="GrandTotalField" runat="server" /></td></tr>
</table>
