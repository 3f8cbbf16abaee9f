<%@ Control AutoEventWireup="false" Inherits="LoginStatusControl" %>
<div class="LoginStatus"><asp:HyperLink ID="lnkStatus" runat="server" /></div>
