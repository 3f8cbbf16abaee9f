<%@ Page AutoEventWireup="false" Inherits="ImageBrowser" %>
<html>
<head runat="server"><title>Image Browser</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<h1>Images in <asp:Label ID="lblFolder" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgImages" runat="server" AutoGenerateColumns="false" DataKeyField="SitePath" CellPadding="3">
<Columns>
<asp:TemplateColumn>
<ItemTemplate><asp:Image ID="imgPreview" runat="server" Height="50" /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="SitePath" HeaderText="File" />
<asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<h2>Upload an Image</h2>
<p><asp:FileUpload ID="ImageUpload" runat="server" />
<asp:ImageButton ID="btnUpload" runat="server" AlternateText="Upload" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" /></p>
</form>
</body>
</html>
