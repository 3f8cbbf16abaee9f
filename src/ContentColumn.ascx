<%@ Control AutoEventWireup="false" Inherits="ContentColumn" %>
<asp:PlaceHolder ID="phColumn" runat="server" />
