<%@ Page AutoEventWireup="false" Inherits="AdminOrders" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Search Orders</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Search Orders</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Keyword</td><td><asp:TextBox ID="KeywordField" runat="server" /></td></tr>
<tr><td>Status</td><td><bvc:SelectDropDownList ID="lstStatus" runat="server">
<asp:ListItem Value="-1">Any</asp:ListItem>
<asp:ListItem Value="1">In Process</asp:ListItem>
<asp:ListItem Value="2">On Hold</asp:ListItem>
<asp:ListItem Value="3">Problem</asp:ListItem>
<asp:ListItem Value="4">Completed</asp:ListItem>
<asp:ListItem Value="5">Cancelled</asp:ListItem>
<asp:ListItem Value="6">Voided</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Payment</td><td><bvc:SelectDropDownList ID="lstPaymentStatus" runat="server">
<asp:ListItem Value="-1">Any</asp:ListItem>
<asp:ListItem Value="0">Unpaid</asp:ListItem>
<asp:ListItem Value="10">Authorized</asp:ListItem>
<asp:ListItem Value="20">Paid</asp:ListItem>
<asp:ListItem Value="30">Problem</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Date</td><td><asp:RadioButton ID="rbAnyDate" runat="server" GroupName="DateMode" Text="Any date" Checked="true" /><br />
<asp:RadioButton ID="rbDateRange" runat="server" GroupName="DateMode" Text="From" />
<bvc:DropdownDate ID="FromDateField" runat="server" /> to <bvc:DropdownDate ID="ToDateField" runat="server" /></td></tr>
</table>
<p><asp:ImageButton ID="btnShow" runat="server" AlternateText="Search" /></p>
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
