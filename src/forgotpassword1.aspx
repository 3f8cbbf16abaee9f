<%@ Page AutoEventWireup="false" Inherits="forgotpassword1" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<table width="100%"><tr>
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /></td>
<td valign="top" width="100%">
<div><asp:HyperLink ID="TrailHomeLink" runat="server" NavigateUrl="~/default.aspx" Text="Home" /></div>
<bvc:WebPageMessage ID="msg" runat="server" />
<h1><asp:Label ID="TitleLabel" runat="server" /></h1>
<p>Enter the email address of your account and a new password will be sent to it.</p>
<asp:ValidationSummary ID="valSummary" runat="server" />
<table>
<tr><td><asp:Label ID="lblUsername" runat="server" AssociatedControlID="inUsername" /></td>
<td><asp:TextBox ID="inUsername" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="val2Username" runat="server" ControlToValidate="inUsername" ErrorMessage="Please enter your email address" />
<asp:RegularExpressionValidator ID="valUsername" runat="server" ControlToValidate="inUsername" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Please enter a valid email address" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Cancel" CausesValidation="False" /> <asp:ImageButton ID="btnSend" runat="server" AlternateText="Reset Password" /></td></tr>
</table>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inUsername" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server"><mb:DefaultButtonSetting Parent="inUsername" Button="btnSend" /></mb:DefaultButtons>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
