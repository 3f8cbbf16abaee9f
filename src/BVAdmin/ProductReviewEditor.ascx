<%@ Control AutoEventWireup="false" Inherits="ProductReviewEditor" %>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Product</td><td><asp:Label ID="lblProductName" runat="server" /></td></tr>
<tr><td>Date</td><td><asp:Label ID="lblReviewDate" runat="server" /></td></tr>
<tr><td>Rating</td><td><asp:TextBox ID="RatingField" runat="server" Columns="5" /></td></tr>
<tr><td>Karma</td><td><asp:TextBox ID="KarmaField" runat="server" Columns="5" /></td></tr>
<tr><td valign="top">Review</td><td><asp:TextBox ID="DescriptionField" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkApproved" runat="server" Text="Approved" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnOK" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
