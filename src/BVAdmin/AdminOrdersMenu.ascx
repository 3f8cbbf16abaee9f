<%@ Control AutoEventWireup="false" Inherits="AdminOrdersMenu" %>
<table class="AdminMenu" cellspacing="0" cellpadding="2">
<tr><td class="AdminMenuTitle">Orders</td></tr>
<tr><td class="ItemStyle1" height="25"><a href="Orders_Default.aspx"><span>Order Manager</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="AdminOrders.aspx"><span>Search Orders</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="unpaid.aspx"><span>Unpaid Orders</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="UPSOnlineTools.aspx"><span>UPS Online Tools</span></a></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
</table>
