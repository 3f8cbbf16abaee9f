<%@ Control AutoEventWireup="false" Inherits="SearchBox" %>
<div class="SearchBox"><asp:Label ID="TitleLabel" runat="server" CssClass="BoxTitle" />
<asp:TextBox ID="boxSearchBox" runat="server" /><asp:ImageButton ID="btnSearchBox" runat="server" AlternateText="Go" OnClick="btnSearchBox_OnClick" CausesValidation="false" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server"><mb:DefaultButtonSetting Parent="boxSearchBox" Button="btnSearchBox" /></mb:DefaultButtons></div>
