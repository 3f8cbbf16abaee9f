<%@ Control AutoEventWireup="false" Inherits="MainMenu" %>
<div class="MainMenu"><asp:Literal ID="litMenu" runat="server" /><asp:Literal ID="litSubMenu" runat="server" /></div>
