<%@ Page AutoEventWireup="false" Inherits="orders_ship" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Ship Order</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Ship Order <asp:Label ID="lblOrderNumber" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table width="100%">
<tr><td valign="top" width="50%">
<table>
<tr><td align="right">Customer:</td><td><asp:Label ID="lblUsername" runat="server" /></td></tr>
<tr><td align="right">Status:</td><td><asp:Label ID="StatusField" runat="server" /><asp:Label ID="lblStatus" runat="server" /></td></tr>
<tr><td align="right" valign="top">Instructions:</td><td><asp:Label ID="lblInstructions" runat="server" /></td></tr>
</table>
<p><asp:HyperLink ID="lnkPackingSlip" runat="server" Text="Packing Slip" /> | <asp:HyperLink ID="lnkInvoice" runat="server" Text="Invoice" /></p>
</td><td valign="top" width="50%">
<h2>Payment</h2>
<asp:Label ID="lblPaymentStatus" runat="server" />
</td></tr>
</table>
<h2>Packages</h2>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="false" Width="100%">
<ItemTemplate>
<h3>Package</h3>
<table width="100%">
<tr><td valign="top" width="50%">
<b>Ship To:</b><br /><asp:Label ID="PackageShipAddress" runat="server" />
</td><td valign="top" width="50%">
<table>
<tr><td align="right">Requested Shipping:</td><td><asp:Label ID="RequestedShippingBy" runat="server" /></td></tr>
<tr><td align="right">Ship By:</td><td><bvc:SelectDropDownList ID="TrackByField" runat="server">
<asp:ListItem Value="0">UPS</asp:ListItem>
<asp:ListItem Value="1">Canada Post</asp:ListItem>
<asp:ListItem Value="2">Purolator</asp:ListItem>
<asp:ListItem Value="3">Other</asp:ListItem>
<asp:ListItem Value="4">Non-Trackable</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Tracking Number:</td><td><asp:TextBox ID="TrackingNumberField" runat="server" Columns="30" /></td></tr>
<tr><td></td><td><asp:HyperLink ID="lnkShipByUPS" runat="server" Text="Ship with UPS" /></td></tr>
</table>
</td></tr>
</table>
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" Width="100%">
<Columns>
<asp:TemplateColumn HeaderText="Action">
<ItemTemplate>
<bvc:SelectDropDownList ID="ActionField" runat="server">
<asp:ListItem Value="1">Ship</asp:ListItem>
<asp:ListItem Value="2">Unship</asp:ListItem>
</bvc:SelectDropDownList>
<asp:TextBox ID="QuantityField" runat="server" Columns="4" />
</ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Item" />
<asp:BoundColumn HeaderText="Ordered" DataField="Qty" />
<asp:BoundColumn HeaderText="Shipped" DataField="QtyShipped" />
</Columns>
</asp:DataGrid>
</ItemTemplate>
</asp:DataList>
<p><asp:ImageButton ID="btnSubmit" runat="server" AlternateText="Save Shipping" />
<asp:ImageButton ID="btnContinue" runat="server" AlternateText="Continue" /></p>
</td></tr></table>
</form>
</body>
</html>
