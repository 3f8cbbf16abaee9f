<%@ Page AutoEventWireup="false" Inherits="Closed" %>
<html>
<head><title>Store Closed</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<h1>Store Closed</h1>
<asp:Label ID="Description" runat="server" />
<asp:Label ID="lblContent" runat="server" />
<asp:Panel ID="pnlAdmin" runat="server">
<asp:ImageButton ID="btnOpenStore" runat="server" AlternateText="Open Store" />
<asp:ImageButton ID="btnGoToAdmin" runat="server" AlternateText="Go To Admin" />
</asp:Panel>
</form>
</body>
</html>
