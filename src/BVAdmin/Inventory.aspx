<%@ Page AutoEventWireup="false" Inherits="Products_Inventory" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Inventory Import/Export</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top">
<h1>Inventory Import/Export</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnExport" runat="server" AlternateText="Export Inventory XML" />
<asp:ImageButton ID="btnImport" runat="server" AlternateText="Import Inventory XML" /></p>
<asp:TextBox ID="xmlField" runat="server" TextMode="MultiLine" Rows="25" Columns="100" />
</td></tr></table>
</form>
</body>
</html>
