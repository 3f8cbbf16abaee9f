<%@ Control AutoEventWireup="false" Inherits="OrderViewer" %>
<div class="OrderViewer">
<asp:Label ID="lblError" runat="server" />
<h2><asp:Label ID="lblOrderNumber" runat="server" /><asp:Label ID="lblTime" runat="server" /></h2>
<div>Status: <asp:Label ID="lblStatus" runat="server" /></div>
<img id="PrintButton" runat="server" alt="Print" onclick="window.print();" />
<asp:Panel ID="DownloadPanel" runat="server" Visible="False">
<p>Your files are ready to download: <asp:HyperLink ID="downloadLink" runat="server" /></p>
<asp:ImageButton ID="DownloadButton" runat="server" AlternateText="Download" CausesValidation="False" />
</asp:Panel>
<asp:Panel ID="pnlDownloadUnPaid" runat="server" Visible="False">
<p>Your files can be downloaded here once payment for the order has been received: <asp:HyperLink ID="downloadLinkUnpaid" runat="server" /></p>
</asp:Panel>
<table>
<tr>
<td valign="top"><h3>Bill To</h3><asp:Label ID="lblBillAddress" runat="server" /></td>
<td valign="top"><h3>Payment</h3><asp:Label ID="lblPaymentMethod" runat="server" /></td>
<td valign="top"><h3>Coupons</h3><asp:Label ID="lblCoupon" runat="server" /></td>
</tr>
</table>
<h3>Instructions</h3>
<asp:Label ID="lblInstructions" runat="server" />
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="False">
<ItemTemplate>
<h3>Ship To</h3>
<asp:Label ID="PackageShipAddress" runat="server" />
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="False" DataKeyField="ID">
<Columns>
<asp:TemplateColumn HeaderText="Item"></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Price"></asp:TemplateColumn>
<asp:BoundColumn DataField="Qty" HeaderText="Quantity" />
<asp:TemplateColumn HeaderText="Total"></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Shipped"></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</ItemTemplate>
</asp:DataList>
<asp:Label ID="NonShippingLabel" runat="server" Text="Items that do not ship" Visible="False" />
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="False" DataKeyField="ID">
<Columns>
<asp:TemplateColumn HeaderText="Item"></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Price"></asp:TemplateColumn>
<asp:BoundColumn DataField="Qty" HeaderText="Quantity" />
<asp:TemplateColumn HeaderText="Total"></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Shipped"></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<table>
<tr><td>Subtotal:</td><td><asp:Label ID="lblSubTotal" runat="server" /></td></tr>
<tr><td>Gift Wrap:</td><td><asp:Label ID="lblGiftWrapCharge" runat="server" /></td></tr>
<tr><td>Tax:</td><td><asp:Label ID="lblTaxTotal" runat="server" /></td></tr>
<tr><td>Shipping <asp:Label ID="lblShippingMethod" runat="server" />:</td><td><asp:Label ID="lblShippingTotal" runat="server" /></td></tr>
<tr><td>Handling:</td><td><asp:Label ID="lblHandlingTotal" runat="server" /></td></tr>
<tr><td>Grand Total:</td><td><asp:Label ID="lblGrandTotal" runat="server" /></td></tr>
</table>
</div>
