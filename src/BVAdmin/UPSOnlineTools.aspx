<%@ Page AutoEventWireup="false" Inherits="Orders_UPSOnlineTools" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="UPS_Copyright" Src="UPS_Copyright.ascx" %>
<html>
<head runat="server"><title>UPS Online Tools</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>UPS Online Tools</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<uc:UPS_Copyright ID="UPS_Copyright1" runat="server" />
</td></tr></table>
</form>
</body>
</html>
