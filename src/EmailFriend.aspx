<%@ Page AutoEventWireup="false" Inherits="EmailFriend1" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<h1>Email This Page</h1>
<asp:ValidationSummary ID="valSummary" runat="server" />
<asp:Label ID="lblErrorMessage" runat="server" />
<asp:Label ID="lblResults" runat="server" />
<asp:Panel ID="pnlMain" runat="server">
<table>
<tr><td>Friend's Email:</td><td><asp:TextBox ID="inEmail" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valEmail" runat="server" ControlToValidate="inEmail" Display="Dynamic" ErrorMessage="Please enter your friend's email address." />
<asp:RegularExpressionValidator ID="valEmail2" runat="server" ControlToValidate="inEmail" Display="Dynamic" ErrorMessage="Please enter a valid email address for your friend." ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" /></td></tr>
<tr><td>Your Email:</td><td><asp:TextBox ID="FromEmailField" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator1" runat="server" ControlToValidate="FromEmailField" Display="Dynamic" ErrorMessage="Please enter your email address." />
<asp:RegularExpressionValidator ID="Regularexpressionvalidator1" runat="server" ControlToValidate="FromEmailField" Display="Dynamic" ErrorMessage="Please enter a valid email address for yourself." ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" /></td></tr>
<tr><td>Message:</td><td><asp:TextBox ID="inMessage" runat="server" TextMode="MultiLine" Columns="40" Rows="5" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnSend" runat="server" AlternateText="Send" OnClick="btnSend_OnClick" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlRegister" runat="server" />
</form>
</body>
</html>
