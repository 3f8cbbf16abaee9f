<%@ Control AutoEventWireup="false" Inherits="StyleSheetSelector" %>
<asp:DropDownList ID="ThemeList" runat="server" />
<asp:ImageButton ID="btnSelectTheme" runat="server" AlternateText="Use This Theme" CausesValidation="false" />
