<%@ Page AutoEventWireup="false" Inherits="orders_unpaid" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Unpaid Orders</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Unpaid Orders</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:Label ID="lblResponse" runat="server" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:HyperLinkColumn HeaderText="Order" DataTextField="OrderNumber" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:BoundColumn HeaderText="Date" DataField="TimeOfOrder" />
<asp:BoundColumn HeaderText="Customer" DataField="UserName" />
<asp:BoundColumn HeaderText="Total" DataField="GrandTotal" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
