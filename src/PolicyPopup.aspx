<%@ Page AutoEventWireup="false" Inherits="PolicyPopup" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<bvc:WebPageMessage ID="msg" runat="server" />
<h1><asp:Label ID="lblTitle" runat="server" /></h1>
<asp:DataGrid ID="dgPolicy" runat="server" AutoGenerateColumns="False" ShowHeader="False" GridLines="None">
<Columns>
<asp:TemplateColumn>
<ItemTemplate><h2><%# Eval("Name") %></h2><%# Eval("Description") %></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
