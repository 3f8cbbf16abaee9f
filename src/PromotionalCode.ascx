<%@ Control AutoEventWireup="false" Inherits="PromotionalCode" %>
<asp:Panel ID="pnlCoupon" runat="server">
Promotional Code: <asp:TextBox ID="inCouponCode" runat="server" Columns="20" />
<asp:ImageButton ID="btnApply" runat="server" AlternateText="Apply Promotional Code" CausesValidation="False" /><br />
<asp:Label ID="lblError" runat="server" /><br />
<asp:Label ID="lblCouponCode" runat="server" />
</asp:Panel>
