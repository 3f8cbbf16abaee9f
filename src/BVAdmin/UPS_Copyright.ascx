<%@ Control AutoEventWireup="false" Inherits="UPS_Copyright" %>
<p><img id="logoImage" runat="server" alt="UPS" /><br />
UPS, the UPS brand mark and the color brown are trademarks of United Parcel Service of America, Inc. All rights reserved.</p>
