<%@ Page AutoEventWireup="false" Inherits="configuration_messages" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>E-mail Messages</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>E-mail Messages</h1>
<ul>
<li><a href="configuration_message_orderupdate.aspx">Order Update</a></li>
<li><a href="AdminOrderReceipt.aspx">Admin Order Receipt</a></li>
</ul>
</td></tr></table>
</form>
</body>
</html>
