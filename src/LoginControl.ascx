<%@ Control AutoEventWireup="false" Inherits="LoginControl" %>
<div class="LoginControl">
<asp:ValidationSummary ID="valSummary" runat="server" ValidationGroup="Login" />
<asp:Label ID="lblErrorMessage" runat="server" />
<table>
<tr><td><asp:Label ID="lblUsername" runat="server" AssociatedControlID="inUsername" /></td>
<td><asp:TextBox ID="inUsername" runat="server" Columns="30" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="val2Username" runat="server" ControlToValidate="inUsername" ValidationGroup="Login" ErrorMessage="Please enter your email address" />
<asp:RegularExpressionValidator ID="valUsername" runat="server" ControlToValidate="inUsername" ValidationGroup="Login" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Please enter a valid email address" /></td></tr>
<tr><td><asp:Label ID="lblPassword" runat="server" AssociatedControlID="inPassword" /></td>
<td><asp:TextBox ID="inPassword" runat="server" Columns="30" TextMode="Password" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="val2password" runat="server" ControlToValidate="inPassword" ValidationGroup="Login" ErrorMessage="Please enter your password" />
<asp:RegularExpressionValidator ID="valPassword" runat="server" ControlToValidate="inPassword" ValidationGroup="Login" ValidationExpression=".+" ErrorMessage="Please enter your password" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="inRememberMe" runat="server" Text="Remember me" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnDoLogin" runat="server" AlternateText="Login" ValidationGroup="Login" /></td></tr>
<tr><td></td><td><asp:HyperLink ID="lnkForgotPassword" runat="server" NavigateUrl="~/forgotpassword1.aspx" Text="Forgot your password?" /></td></tr>
</table>
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="inUsername" Button="btnDoLogin" />
<mb:DefaultButtonSetting Parent="inPassword" Button="btnDoLogin" />
</mb:DefaultButtons>
</div>
