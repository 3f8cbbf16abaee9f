<%@ Page AutoEventWireup="false" Inherits="HeadlinePopup" %>
<html>
<head runat="server"><title>Headline</title></head>
<body>
<form id="form1" runat="server">
<h1><asp:Label ID="lblTitle" runat="server" /></h1>
<p><asp:Label ID="lblDate" runat="server" /></p>
<p><asp:Label ID="lblDescription" runat="server" /></p>
<p><a href="javascript:window.close();">Close</a></p>
</form>
</body>
</html>
