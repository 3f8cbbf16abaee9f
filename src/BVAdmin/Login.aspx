<%@ Page AutoEventWireup="false" Inherits="login1" %>
<html>
<head runat="server"><title>Administration Sign In</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<h1>Administration Sign In</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Table ID="tblMain" runat="server">
<asp:TableRow><asp:TableCell>Username</asp:TableCell><asp:TableCell><asp:TextBox ID="inUsername" runat="server" Columns="30" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>Password</asp:TableCell><asp:TableCell><asp:TextBox ID="inPassword" runat="server" Columns="30" TextMode="Password" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>&nbsp;</asp:TableCell><asp:TableCell><asp:ImageButton ID="btnLogin" runat="server" ImageUrl="../images/buttons/Login.gif" AlternateText="Login" /></asp:TableCell></asp:TableRow>
</asp:Table>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inUsername" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="inUsername" Button="btnLogin" />
<mb:DefaultButtonSetting Parent="inPassword" Button="btnLogin" />
</mb:DefaultButtons>
</form>
</body>
</html>
