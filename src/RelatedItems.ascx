<%@ Control AutoEventWireup="false" Inherits="RelatedItems" %>
<asp:Panel ID="pnlMain" runat="server"><asp:Label ID="TitleLabel" runat="server" /><br /><asp:PlaceHolder ID="phItems" runat="server" /></asp:Panel>
