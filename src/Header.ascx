<%@ Control AutoEventWireup="false" Inherits="TorriTra.IXNOTRO.Core.UIControls.Header" %>
<%@ Register TagPrefix="uc" TagName="MainMenu" Src="MainMenu.ascx" %>
<div class="Header">
<a id="lnkHome" runat="server"><img id="LogoImage" runat="server" alt="Home" border="0" /></a>
<asp:HyperLink ID="lnkCart" runat="server" /> | <asp:HyperLink ID="lnkMyAccount" runat="server" /> | <asp:HyperLink ID="lnkSearch" runat="server" /> | <asp:HyperLink ID="lnkCustomerService" runat="server" />
<uc:MainMenu ID="MainMenu1" runat="server" />
</div>
