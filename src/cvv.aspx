<%@ Page AutoEventWireup="false" Inherits="cvv" %>
<html>
<head runat="server"><title>Card Security Code</title>
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<h1>Card Security Code</h1>
<p>The card security code is a short number printed on your credit card, apart from the card number. It helps show that the card is in your hands.</p>
<p>Visa, MasterCard and Discover: the last three digits printed on the signature strip on the back of the card.</p>
<p>American Express: the four digits printed above the card number on the front of the card.</p>
</body>
</html>
