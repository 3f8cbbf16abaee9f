<%@ Page AutoEventWireup="false" Inherits="Orders_Default" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Order Manager</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Order Manager</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>
<asp:ImageButton ID="btnAll" runat="server" AlternateText="All" />
<asp:ImageButton ID="btnOnHold" runat="server" AlternateText="On Hold" />
<asp:ImageButton ID="btnProblem" runat="server" AlternateText="Problem" />
<asp:ImageButton ID="btnUnPaid" runat="server" AlternateText="Unpaid" />
<asp:ImageButton ID="btnUnshipped" runat="server" AlternateText="Unshipped" />
<asp:ImageButton ID="btnCompleted" runat="server" AlternateText="Completed" />
</p>
<p>Date range <bvc:SelectDropDownList ID="DateRangeField" runat="server" AutoPostBack="true">
<asp:ListItem Value="0">Today</asp:ListItem>
<asp:ListItem Value="1">Yesterday</asp:ListItem>
<asp:ListItem Value="2">This Week</asp:ListItem>
<asp:ListItem Value="3">Last Week</asp:ListItem>
<asp:ListItem Value="4">This Month</asp:ListItem>
<asp:ListItem Value="5">Last Month</asp:ListItem>
<asp:ListItem Value="6">Last 31 Days</asp:ListItem>
<asp:ListItem Value="7">This Year</asp:ListItem>
<asp:ListItem Value="8">Last Year</asp:ListItem>
<asp:ListItem Value="9">All</asp:ListItem>
</bvc:SelectDropDownList></p>
<asp:DataGrid ID="dgOrders" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" CellPadding="3">
<Columns>
<mb:RowSelectorColumn AllowSelectAll="true" />
<asp:HyperLinkColumn HeaderText="Order" DataTextField="OrderNumber" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:TemplateColumn HeaderText="Customer"><ItemTemplate><%# Eval("UserName") %></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Total" DataField="GrandTotal" DataFormatString="{0:c}" />
<asp:BoundColumn HeaderText="Date" DataField="TimeOfOrder" />
<asp:BoundColumn HeaderText="Status" DataField="StatusCode" />
<asp:TemplateColumn HeaderText="Action"><ItemTemplate><asp:DropDownList ID="ActionList" runat="server" /> <asp:Button ID="btnGo" runat="server" CommandName="Edit" Text="Go" /></ItemTemplate></asp:TemplateColumn>
</Columns>
<PagerStyle Mode="NumericPages" />
</asp:DataGrid>
<p>Mark selected as <bvc:SelectDropDownList ID="UpdateStatusField" runat="server">
<asp:ListItem Value="1">In Process</asp:ListItem>
<asp:ListItem Value="2">On Hold</asp:ListItem>
<asp:ListItem Value="3">Problem</asp:ListItem>
<asp:ListItem Value="4">Completed</asp:ListItem>
<asp:ListItem Value="6">Void</asp:ListItem>
<asp:ListItem Value="20">Paid</asp:ListItem>
<asp:ListItem Value="10">Payment Authorized</asp:ListItem>
<asp:ListItem Value="0">Unpaid</asp:ListItem>
<asp:ListItem Value="2000">Unshipped</asp:ListItem>
<asp:ListItem Value="2001">Partially Shipped</asp:ListItem>
<asp:ListItem Value="2002">Shipped</asp:ListItem>
</bvc:SelectDropDownList>
<asp:ImageButton ID="btnMarkSelectedAs" runat="server" AlternateText="Mark Selected" /></p>
<p>Print selected <bvc:SelectDropDownList ID="PrintTypeField" runat="server">
<asp:ListItem Value="7001">Invoice</asp:ListItem>
<asp:ListItem Value="7000">Packing Slip</asp:ListItem>
<asp:ListItem Value="7002">Admin Record</asp:ListItem>
</bvc:SelectDropDownList>
<asp:ImageButton ID="btnPrint" runat="server" AlternateText="Print Selected" /></p>
<p><mb:ConfirmedImageButton ID="btnDeleteOrder" runat="server" AlternateText="Void Selected" Message="Void the selected orders?" /></p>
</td></tr></table>
</form>
</body>
</html>
