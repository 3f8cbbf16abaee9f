<%@ Control AutoEventWireup="false" Inherits="PackingSlip" %>
<p><asp:Image ID="StoreLogo" runat="server" AlternateText="Store Logo" /><br /><asp:Label ID="StoreAddress" runat="server" /></p>
<h2>Packing Slip</h2>
<p><asp:Label ID="lblOrderNumber" runat="server" /><br />
Placed <asp:Label ID="lblOrderDate" runat="server" /></p>
<p>Instructions: <asp:Label ID="lblInstructions" runat="server" /></p>
<asp:DataList ID="PackageList" runat="server" DataKeyField="ID" Visible="false">
<ItemTemplate>
<p>Ship To<br /><asp:Label ID="PackageShipAddress" runat="server" /></p>
<asp:DataGrid ID="PackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="SKU" DataField="ProductID" />
<asp:BoundColumn HeaderText="Item" DataField="DisplayName" />
</Columns>
</asp:DataGrid>
</ItemTemplate>
</asp:DataList>
<p><asp:Label ID="NonShippingLabel" runat="server" Text="Items that do not ship" /></p>
<asp:DataGrid ID="NonPackageItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn HeaderText="Qty" DataField="Qty" />
<asp:BoundColumn HeaderText="SKU" DataField="ProductID" />
<asp:BoundColumn HeaderText="Item" DataField="DisplayName" />
</Columns>
</asp:DataGrid>
