<%@ Control AutoEventWireup="false" Inherits="AdminProductTabs" %>
<table class="AdminProductTabs" cellspacing="0" cellpadding="3">
<tr><td class="ItemStyle1" height="25"><asp:LinkButton ID="lnkInfo" runat="server" Text="General Info" CausesValidation="false" /></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><asp:LinkButton ID="lnkCategories" runat="server" Text="Categories" CausesValidation="false" /></td></tr>
<tr><td class="ItemStyle1" height="25"><asp:LinkButton ID="lnkChoices" runat="server" Text="Choices" CausesValidation="false" /></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><asp:LinkButton ID="lnkInventory" runat="server" Text="Inventory" CausesValidation="false" /></td></tr>
<tr><td class="ItemStyle1" height="25"><asp:LinkButton ID="lnkImages" runat="server" Text="Images" CausesValidation="false" /></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><asp:LinkButton ID="lnkRelated" runat="server" Text="Related Items" CausesValidation="false" /></td></tr>
<tr><td class="ItemStyle1" height="25"><asp:LinkButton ID="lnkFiles" runat="server" Text="File Downloads" CausesValidation="false" /></td></tr>
<tr><td class="AlternateItemStyle1" height="25"><asp:LinkButton ID="lnkReviews" runat="server" Text="Reviews" CausesValidation="false" /></td></tr>
<tr><td class="ItemStyle1" height="25"><asp:LinkButton ID="lnkVolumeDiscounts" runat="server" Text="Volume Discounts" CausesValidation="false" /></td></tr>
<asp:Literal ID="litPlugins" runat="server" />
<tr><td class="AlternateItemStyle1" height="25"><asp:LinkButton ID="lnkContinue" runat="server" Text="Back to Product List" CausesValidation="false" /></td></tr>
</table>
