<%@ Control AutoEventWireup="false" Inherits="CategoryList" %>
<div class="CategoryList"><asp:Label ID="TitleLabel" runat="server" CssClass="BoxTitle" /><asp:Label ID="lblCategoryTree" runat="server" /></div>
