<%@ Control AutoEventWireup="false" Inherits="SettingsMenu" %>
<table class="AdminMenu" cellspacing="0" cellpadding="2">
<tr><td class="AdminMenuTitle">Settings</td></tr>
<tr><td class="ItemStyle1" height="25"><a href="Configuration_Display.aspx"><span>Display</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="configuration_orders.aspx"><span>Orders</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_payment.aspx"><span>Payment</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="configuration_shipping.aspx"><span>Shipping</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_taxes.aspx"><span>Taxes</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="countries.aspx"><span>Countries</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_inventory.aspx"><span>Inventory</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="configuration_categories.aspx"><span>Categories</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_GiftCertificates.aspx"><span>Gift Certificates</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="affiliate.aspx"><span>Affiliate Program</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="returns.2.aspx"><span>Returns</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="configuration_fraud.aspx"><span>Fraud Screening</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_styles.aspx"><span>Styles</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="SiteTerms.aspx"><span>Site Terms</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="configuration_export.aspx"><span>Export</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="security.aspx"><span>Security</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="serverOptions.aspx"><span>Server Options</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="Configuration_appsettings.aspx"><span>Application Settings</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="Diagnostics.aspx"><span>Diagnostics</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="eventviewer.aspx"><span>Event Viewer</span></a></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
</table>
