<%@ Control AutoEventWireup="false" Inherits="EmailThisPage" %>
<mb:RemoteWindow ID="RemoteWindow1" runat="server"><asp:Image ID="imgEmail" runat="server" AlternateText="Email this page" /></mb:RemoteWindow>
