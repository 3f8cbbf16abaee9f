<%@ Page AutoEventWireup="false" Inherits="Products_ProductChoices_EditItem" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Edit Choice Item</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Choice Item</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Display Text</td><td><asp:TextBox ID="DisplayTextField" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="lblValue" runat="server" Text="Value" /></td><td><asp:TextBox ID="DisplayValueField" runat="server" Columns="40" /></td></tr>
<tr id="trSKU" runat="server" visible="false"><td valign="top">Accessory Product</td><td>
<uc:ProductPicker ID="ProductPicker1" runat="server" /><br />
<asp:ImageButton ID="btnSelect" runat="server" AlternateText="Use Selected Product" /><br />
Quantity <asp:TextBox ID="QuantityField" runat="server" Columns="5" /></td></tr>
<tr id="trPriceAdjustment" runat="server"><td>Price Adjustment</td><td><asp:TextBox ID="PriceAdjustmentField" runat="server" Columns="10" /></td></tr>
<tr id="trCostAdjustment" runat="server"><td>Cost Adjustment</td><td><asp:TextBox ID="CostAdjustmentField" runat="server" Columns="10" /></td></tr>
<tr id="trWeightAdjustment" runat="server"><td>Weight Adjustment</td><td><asp:TextBox ID="WeightAdjustmentField" runat="server" Columns="10" /></td></tr>
<tr id="trShipCost" runat="server"><td>Shipping Cost Adjustment</td><td><asp:TextBox ID="ShippingCostAdjustmentField" runat="server" Columns="10" /></td></tr>
<tr><td>Image URL</td><td><asp:TextBox ID="ImageURLField" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkSelected" runat="server" Text="Selected by default" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkNullItem" runat="server" Text="Null item (counts as no selection)" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOK" runat="server" AlternateText="OK" /></p>
</form>
</body>
</html>
