<%@ Control AutoEventWireup="false" Inherits="Footer" %>
<div class="Footer">
<asp:HyperLink ID="linkHome" runat="server" /> | <asp:HyperLink ID="linkCart" runat="server" /> | <asp:HyperLink ID="linkMyAccount" runat="server" /> | <asp:HyperLink ID="linkCustomerService" runat="server" /> | <asp:HyperLink ID="linkPrivacy" runat="server" />
<asp:PlaceHolder ID="CustomPagesPlaceHolder" runat="server" />
<br /><asp:Label ID="lblCopyright" runat="server" /> <asp:Label ID="PoweredBy" runat="server" />
<bvc:PageTimerControl ID="PageTimerControl1" runat="server" />
</div>
