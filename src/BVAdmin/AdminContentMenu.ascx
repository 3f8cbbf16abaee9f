<%@ Control AutoEventWireup="false" Inherits="AdminContentMenu" %>
<table class="AdminMenu" cellspacing="0" cellpadding="2">
<tr><td class="AdminMenuTitle">Content</td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_Homepage.aspx"><span>Home Page</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="content_CategoryPage.aspx"><span>Category Page</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_ProductPage.aspx"><span>Product Page</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="content_custompages.aspx"><span>Custom Pages</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_metatags.aspx"><span>Meta Tags</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="content_privacy.aspx"><span>Privacy Policy</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_shipping.aspx"><span>Shipping Policy</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="returns.aspx"><span>Return Policy</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="terms.aspx"><span>Terms and Conditions</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="content_help.aspx"><span>Help</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_contact.aspx"><span>Contact Us</span></a></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><a href="content_messages.aspx"><span>E-mail Messages</span></a></td></tr>
<tr><td class="ItemStyle1" height="25"><a href="content_storeclosed.aspx"><span>Store Closed</span></a></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
</table>
