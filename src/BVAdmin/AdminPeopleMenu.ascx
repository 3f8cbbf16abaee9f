<%@ Control AutoEventWireup="false" Inherits="AdminPeopleMenu" %>
<table class="AdminMenu" cellspacing="0" cellpadding="2">
<tr><td class="AdminMenuTitle">People</td></tr>
<tr><td class="ItemStyle1" height="25"><a href="people_Users.aspx"><span>Users</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="people_Roles.aspx"><span>Groups</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="people_affiliates.aspx"><span>Affiliates</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="people_MailingLists.aspx"><span>Mailing Lists</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="people_Manufacturers.aspx"><span>Manufacturers</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="people_Vendors.aspx"><span>Vendors</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="people_pricingLevels.aspx"><span>Pricing Levels</span></a></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
</table>
