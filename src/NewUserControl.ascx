<%@ Control AutoEventWireup="false" Inherits="NewUserControl" %>
<div class="NewUserControl">
<asp:ValidationSummary ID="valSummary" runat="server" ValidationGroup="NewUser" />
<asp:Label ID="lblErrorMessage" runat="server" />
<table>
<tr><td><asp:Label ID="lblUsername" runat="server" AssociatedControlID="inUsername" /></td>
<td><asp:TextBox ID="inUsername" runat="server" Columns="30" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="val2Username" runat="server" ControlToValidate="inUsername" ValidationGroup="NewUser" ErrorMessage="Please enter your email address" />
<asp:RegularExpressionValidator ID="valUsername" runat="server" ControlToValidate="inUsername" ValidationGroup="NewUser" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Please enter a valid email address" /></td></tr>
<tr><td><asp:Label ID="lblPassword" runat="server" AssociatedControlID="inPassword" /></td>
<td><asp:TextBox ID="inPassword" runat="server" Columns="30" TextMode="Password" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="val2password" runat="server" ControlToValidate="inPassword" ValidationGroup="NewUser" ErrorMessage="Please enter a password" />
<asp:RegularExpressionValidator ID="valPassword" runat="server" ControlToValidate="inPassword" ValidationGroup="NewUser" ValidationExpression=".+" ErrorMessage="Please enter a password" /></td></tr>
<tr><td><asp:Label ID="lblConfirmPassword" runat="server" AssociatedControlID="inPassword2" /></td>
<td><asp:TextBox ID="inPassword2" runat="server" Columns="30" TextMode="Password" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="valConfirmPassword" runat="server" ControlToValidate="inPassword2" ValidationGroup="NewUser" ErrorMessage="Please confirm your password" />
<asp:CompareValidator ID="valComparePassword" runat="server" ControlToValidate="inPassword2" ControlToCompare="inPassword" ValidationGroup="NewUser" ErrorMessage="The passwords do not match" /></td></tr>
<tr><td>First Name</td>
<td><asp:TextBox ID="inFirstName" runat="server" Columns="30" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="valFirstName" runat="server" ControlToValidate="inFirstName" ValidationGroup="NewUser" ErrorMessage="Please enter your first name" /></td></tr>
<tr><td>Last Name</td>
<td><asp:TextBox ID="inLastName" runat="server" Columns="30" CssClass="FormInput" />
<asp:RequiredFieldValidator ID="valLastName" runat="server" ControlToValidate="inLastName" ValidationGroup="NewUser" ErrorMessage="Please enter your last name" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnDoLogin" runat="server" AlternateText="Create Account" ValidationGroup="NewUser" /></td></tr>
</table>
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="inUsername" Button="btnDoLogin" />
<mb:DefaultButtonSetting Parent="inPassword" Button="btnDoLogin" />
<mb:DefaultButtonSetting Parent="inPassword2" Button="btnDoLogin" />
<mb:DefaultButtonSetting Parent="inFirstName" Button="btnDoLogin" />
<mb:DefaultButtonSetting Parent="inLastName" Button="btnDoLogin" />
</mb:DefaultButtons>
</div>
