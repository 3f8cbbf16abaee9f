<%@ Page AutoEventWireup="false" Inherits="orders_details" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminOrdersMenu" Src="AdminOrdersMenu.ascx" %>
<html>
<head runat="server"><title>Order Details</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="4" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminOrdersMenu ID="AdminOrdersMenu1" runat="server" /></td>
<td valign="top">
<h1>Order <asp:Label ID="OrderNumberField" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:DropDownList ID="ActionList" runat="server" />
<asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Go" />
<asp:ImageButton ID="ImageButton2" runat="server" AlternateText="Back to Order Manager" /></p>
<table width="100%">
<tr><td valign="top" width="50%">
<h2>Customer</h2>
<table>
<tr><td align="right">User:</td><td><asp:Label ID="UsernameField" runat="server" /></td></tr>
<tr><td align="right">Ordered:</td><td><asp:Label ID="TimeOfOrderField" runat="server" /></td></tr>
<tr><td align="right" valign="top">Status:</td><td><asp:Label ID="StatusField" runat="server" /></td></tr>
<tr><td align="right" valign="top">Instructions:</td><td><asp:Label ID="lblInstructions" runat="server" /></td></tr>
<tr><td align="right" valign="top">Coupons:</td><td><asp:Label ID="CouponField" runat="server" /></td></tr>
</table>
<h2>Bill To</h2>
<asp:Label ID="BillingAddressField" runat="server" />
</td><td valign="top" width="50%">
<h2>Payment</h2>
<asp:Label ID="PaymentMethodField" runat="server" />
<h2>Totals</h2>
<table>
<tr><td align="right">Sub Total:</td><td align="right"><asp:Label ID="SubTotalField" runat="server" /></td></tr>
<tr><td align="right">Shipping:</td><td align="right"><asp:Label ID="ShippingTotalField" runat="server" /></td></tr>
<tr><td align="right">Handling:</td><td align="right"><asp:Label ID="HandlingTotalField" runat="server" /></td></tr>
<tr><td align="right">Tax:</td><td align="right"><asp:Label ID="TaxTotalField" runat="server" /></td></tr>
<tr><td align="right">Gift Wrapping:</td><td align="right"><asp:Label ID="GiftWrappingTotalField" runat="server" /></td></tr>
<tr><td align="right">Grand Total:</td><td align="right"><asp:Label ID="GrandTotalField" runat="server" /></td></tr>
</table>
</td></tr>
</table>
<h2>Items</h2>
<p>Shipping Method: <asp:Label ID="lblShippingMethod" runat="server" /></p>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="false" Width="100%">
<ItemTemplate>
<h3>Package <%# Eval("ID") %></h3>
<asp:Label ID="PackageShipAddress" runat="server" />
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Item" />
<asp:BoundColumn HeaderText="Price" />
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="Total" />
</Columns>
</asp:DataGrid>
</ItemTemplate>
</asp:DataList>
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="SKU" />
<asp:BoundColumn HeaderText="Non-Shipping Item" />
<asp:BoundColumn HeaderText="Price" />
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="Total" />
</Columns>
</asp:DataGrid>
<asp:Panel ID="pnlGiftCertificates" runat="server">
<h2>Gift Certificates</h2>
<asp:DataGrid ID="dgGiftCertificates" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn HeaderText="Certificate" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<h2>Notes</h2>
<asp:DataGrid ID="dgNotes" runat="server" AutoGenerateColumns="false" DataKeyField="ID" Width="100%">
<Columns>
<asp:BoundColumn HeaderText="Date" DataField="AuditDate" />
<asp:TemplateColumn HeaderText="Note"><ItemTemplate><asp:Literal ID="NoteText" runat="server" Mode="Encode" Text='<%# Eval("Note") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="btnDeleteNote" runat="server" CommandName="Delete" AlternateText="Delete Note" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p>New Note:<br /><asp:TextBox ID="NewNoteField" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /><br />
<asp:ImageButton ID="btnNewNote" runat="server" AlternateText="Add Note" /></p>
<p><asp:ImageButton ID="btnBack" runat="server" AlternateText="Back" /></p>
</td></tr></table>
</form>
</body>
</html>
