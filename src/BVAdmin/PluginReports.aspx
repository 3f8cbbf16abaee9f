<%@ Page AutoEventWireup="false" Inherits="PluginReports" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Reports Plug-in</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Reports Plug-in</h1>
<asp:PlaceHolder ID="plugin1" runat="server" />
</td></tr></table>
</form>
</body>
</html>
