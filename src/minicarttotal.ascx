<%@ Control AutoEventWireup="false" Inherits="MiniCartTotal" %>
<div id="minicarttotal" runat="server" class="MiniCartTotal"><asp:Label ID="lblItemCount" runat="server" /> <asp:Label ID="lblSubTotal" runat="server" /></div>
