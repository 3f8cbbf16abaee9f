<%@ Page AutoEventWireup="false" Inherits="reports_sales_day" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Sales For The Day</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Sales: <asp:Label ID="lblDate" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:Label ID="lblResponse" runat="server" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" ShowFooter="true" CellPadding="3">
<Columns>
<asp:HyperLinkColumn HeaderText="Order" DataTextField="OrderNumber" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" FooterText="Totals" />
<asp:BoundColumn DataField="TimeOfOrder" HeaderText="Time" DataFormatString="{0:t}" />
<asp:BoundColumn DataField="SubTotal" HeaderText="Sub Total" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="ShippingTotal" HeaderText="Shipping" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="HandlingFee" HeaderText="Handling" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="TaxTotal" HeaderText="Tax" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="GrandTotal" HeaderText="Total" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
<p><a href="sales.aspx">Back To Sales Report</a></p>
</td></tr></table>
</form>
</body>
</html>
