<%@ Page AutoEventWireup="false" Inherits="PluginOrders" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Orders Plug-in</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Orders Plug-in</h1>
<asp:PlaceHolder ID="plugin1" runat="server" />
</td></tr></table>
</form>
</body>
</html>
