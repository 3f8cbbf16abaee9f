<%@ Page AutoEventWireup="false" Inherits="orders_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControlSmall" Src="AddressControlSmall.ascx" %>
<%@ Register TagPrefix="uc" TagName="UserPicker" Src="UserPicker.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Edit Order</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Order <asp:Label ID="lblOrderNumber" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Update Order" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" />
<mb:ConfirmedImageButton ID="btnDelete" runat="server" AlternateText="Delete Order" Message="Delete this order for good?" /></p>
<table width="100%">
<tr><td valign="top" width="50%">
<h2>Order</h2>
<table>
<tr><td align="right">Ordered:</td><td><asp:Label ID="lblTimeOfOrder" runat="server" /></td></tr>
<tr><td align="right">Status:</td><td><bvc:SelectDropDownList ID="StatusCodeField" runat="server">
<asp:ListItem Value="0">Shopping Cart</asp:ListItem>
<asp:ListItem Value="1">In Process</asp:ListItem>
<asp:ListItem Value="2">On Hold</asp:ListItem>
<asp:ListItem Value="3">Problem</asp:ListItem>
<asp:ListItem Value="4">Complete</asp:ListItem>
<asp:ListItem Value="5">Cancelled</asp:ListItem>
<asp:ListItem Value="6">Voided</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Payment Status:</td><td><bvc:SelectDropDownList ID="PaymentStatusField" runat="server">
<asp:ListItem Value="0">Unpaid</asp:ListItem>
<asp:ListItem Value="10">Payment Authorized</asp:ListItem>
<asp:ListItem Value="20">Paid</asp:ListItem>
<asp:ListItem Value="30">Payment Problem</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Shipping Status:</td><td><bvc:SelectDropDownList ID="ShippingStatusField" runat="server">
<asp:ListItem Value="0">Nothing To Ship</asp:ListItem>
<asp:ListItem Value="1">Not Shipped</asp:ListItem>
<asp:ListItem Value="2">Partially Shipped</asp:ListItem>
<asp:ListItem Value="3">Shipped</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">User:</td><td><asp:TextBox ID="UsernameField" runat="server" Columns="30" />
<asp:ImageButton ID="btnBrowseForUser" runat="server" AlternateText="Browse for User" /></td></tr>
</table>
<asp:Panel ID="pnlBrowser" runat="server" Visible="false">
<uc:UserPicker ID="UserPicker1" runat="server" /><br />
<asp:ImageButton ID="btnPickUser" runat="server" AlternateText="Use Selected User" />
<asp:ImageButton ID="btnCancelUser" runat="server" AlternateText="Cancel User Browse" />
</asp:Panel>
<h2>Bill To</h2>
<uc:AddressControlSmall ID="BillingAddress" runat="server" />
<h2>Instructions</h2>
<asp:TextBox ID="SpecialInstructionsField" runat="server" TextMode="MultiLine" Rows="4" Columns="40" />
</td><td valign="top" width="50%">
<h2>Payment</h2>
<asp:Label ID="PaymentMethodField" runat="server" />
<h2>Totals</h2>
<table>
<tr><td align="right">Sub Total:</td><td align="right"><asp:Label ID="SubTotalField" runat="server" /></td></tr>
<tr><td align="right">Order Discounts:</td><td align="right"><asp:TextBox ID="OrderDiscountsField" runat="server" Columns="8" /></td></tr>
<tr><td align="right">Shipping:</td><td align="right"><asp:Label ID="ShippingTotalField" runat="server" /></td></tr>
<tr><td align="right">Shipping Discounts:</td><td align="right"><asp:TextBox ID="ShippingDiscountsField" runat="server" Columns="8" /></td></tr>
<tr><td align="right">Handling:</td><td align="right"><asp:Label ID="HandlingTotalField" runat="server" /></td></tr>
<tr><td align="right">Tax:</td><td align="right"><asp:Label ID="TaxTotalField" runat="server" /></td></tr>
<tr><td align="right">Gift Wrapping:</td><td align="right"><asp:Label ID="GiftWrappingTotalField" runat="server" /></td></tr>
<tr><td align="right">Grand Total:</td><td align="right"><asp:Label ID="GrandTotalField" runat="server" /></td></tr>
</table>
</td></tr>
</table>
<h2>Packages</h2>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Width="100%">
<ItemTemplate>
<h3>Package <asp:Label ID="PackageIDField" runat="server" /></h3>
<table>
<tr><td align="right">Shipping Method:</td><td><bvc:SelectDropDownList ID="lstShippingMethod" runat="server" /></td></tr>
<tr><td align="right">Shipping Charge:</td><td><asp:TextBox ID="ShippingChargeField" runat="server" Columns="8" /></td></tr>
<tr><td align="right">Track By:</td><td><bvc:SelectDropDownList ID="TrackByField" runat="server">
<asp:ListItem Value="0">UPS</asp:ListItem>
<asp:ListItem Value="1">US Postal Service</asp:ListItem>
<asp:ListItem Value="2">FedEx</asp:ListItem>
<asp:ListItem Value="3">Other</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Tracking Number:</td><td><asp:TextBox ID="TrackingNumberField" runat="server" Columns="30" /></td></tr>
</table>
<h4>Ship To</h4>
<uc:AddressControlSmall ID="ShipToAddress" runat="server" />
</ItemTemplate>
</asp:DataList>
<h2>Items</h2>
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Item" />
<asp:TemplateColumn HeaderText="Price"><ItemTemplate><asp:TextBox ID="AdjustedPriceField" runat="server" Columns="8" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Qty"><ItemTemplate><asp:TextBox ID="QtyField" runat="server" Columns="4" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Shipped / Returned"><ItemTemplate><asp:TextBox ID="QtyShippedField" runat="server" Columns="4" /> <asp:TextBox ID="QtyReturnedField" runat="server" Columns="4" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn HeaderText="Total" />
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="btnDeleteItem" runat="server" CommandName="Delete" AlternateText="Remove Item" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<h2>Add Item</h2>
<table>
<tr><td align="right">SKU:</td><td><asp:TextBox ID="NewSKUField" runat="server" Columns="20" />
<asp:ImageButton ID="btnExpandAddItems" runat="server" AlternateText="Browse for Product" /></td></tr>
<tr><td align="right">Quantity:</td><td><asp:TextBox ID="NewQtyField" runat="server" Columns="4" Text="1" /></td></tr>
<tr><td align="right">Package:</td><td><asp:DropDownList ID="NewPackageField" runat="server" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="ImageButton2" runat="server" AlternateText="Add Item" /></td></tr>
</table>
<asp:Panel ID="pnlAddItems" runat="server" Visible="false">
<uc:ProductPicker ID="ProductPicker1" runat="server" /><br />
<asp:ImageButton ID="btnPickProduct" runat="server" AlternateText="Use Selected Product" />
<asp:ImageButton ID="btnCancelPickProduct" runat="server" AlternateText="Cancel Product Browse" />
</asp:Panel>
</td></tr></table>
</form>
</body>
</html>
