<%@ Page AutoEventWireup="false" Inherits="ZoomImage" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<div><asp:ImageButton ID="btnLast" runat="server" AlternateText="Previous Image" /> <asp:Label ID="lblCount" runat="server" /> <asp:ImageButton ID="btnNext" runat="server" AlternateText="Next Image" /></div>
<div><asp:Image ID="imgMain" runat="server" AlternateText="" /></div>
</form>
</body>
</html>
