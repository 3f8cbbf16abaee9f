<%@ Page AutoEventWireup="false" Inherits="admindefault" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Administration</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="0" />
<table width="100%"><tr>
<td valign="top">
<h2>To Do</h2>
<asp:DataList ID="ToDoList" runat="server">
<ItemTemplate><asp:HyperLink ID="ToDoLink" runat="server" /></ItemTemplate>
</asp:DataList>
<h2>Unpaid Orders</h2>
<asp:DataGrid ID="dgUnpaid" runat="server" AutoGenerateColumns="False" DataKeyField="ID">
<Columns>
<asp:HyperLinkColumn HeaderText="Order" DataTextField="OrderNumber" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:BoundColumn HeaderText="Date" DataField="TimeOfOrder" DataFormatString="{0:g}" />
<asp:BoundColumn HeaderText="Total" DataField="GrandTotal" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
<asp:HyperLink ID="lnkUnpaidOrders" runat="server" NavigateUrl="orders_default.aspx?mode=4&amp;range=9" />
<h2>Orders To Be Shipped</h2>
<asp:DataGrid ID="dgUnshipped" runat="server" AutoGenerateColumns="False" DataKeyField="ID">
<Columns>
<asp:HyperLinkColumn HeaderText="Order" DataTextField="OrderNumber" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:BoundColumn HeaderText="Date" DataField="TimeOfOrder" DataFormatString="{0:g}" />
<asp:BoundColumn HeaderText="Total" DataField="GrandTotal" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
<asp:HyperLink ID="lnkUnshippedOrders" runat="server" NavigateUrl="orders_default.aspx?mode=5&amp;range=9" />
</td>
<td valign="top" width="35%">
<h2>News</h2>
<asp:DataList ID="HeadlinesList" runat="server">
<ItemTemplate><asp:HyperLink ID="HeadlineLink" runat="server" /></ItemTemplate>
</asp:DataList>
</td>
</tr></table>
</form>
</body>
</html>
