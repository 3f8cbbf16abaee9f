<%@ Control AutoEventWireup="false" Inherits="AdminReportsMenu" %>
<table class="AdminMenu" cellspacing="0" cellpadding="2">
<tr><td class="AdminMenuTitle">Reports</td></tr>
<tr><td class="ItemStyle1" height="25"><a href="sales.aspx"><span>Sales</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="customers.aspx"><span>Customers</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="products.aspx"><span>Products</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="reports.affiliates.aspx"><span>Affiliates</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="GiftCertificates.aspx"><span>Gift Certificates</span></a></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
</table>
