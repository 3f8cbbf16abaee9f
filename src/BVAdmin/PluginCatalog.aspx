<%@ Page AutoEventWireup="false" Inherits="PluginCatalog" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Catalog Plug-in</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Catalog Plug-in</h1>
<asp:PlaceHolder ID="plugin1" runat="server" />
</form>
</body>
</html>
