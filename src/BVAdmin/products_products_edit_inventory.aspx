<%@ Page AutoEventWireup="false" Inherits="products_products_edit_inventory" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Inventory</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Inventory: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td align="right">Current Status:</td><td><asp:Label ID="lblStatus" runat="server" /></td></tr>
<tr><td align="right">Available Quantity:</td><td><asp:TextBox ID="AvailableQtyField" runat="server" Columns="5" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="AvailableQtyField" ErrorMessage="Please enter an available quantity" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td align="right">Low Stock Notice At:</td><td><asp:TextBox ID="LowStockNoticeField" runat="server" Columns="5" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="LowStockNoticeField" ErrorMessage="Please enter a low stock level" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td align="right">When Out Of Stock:</td><td><bvc:SelectDropDownList ID="lstNotAvailableStatus" runat="server">
<asp:ListItem Value="0">Not Available (Not on Site)</asp:ListItem>
<asp:ListItem Value="2">Back-Ordered (users can purchase)</asp:ListItem>
<asp:ListItem Value="3">Back-Ordered (users can not purchase)</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right" valign="top">Not Available Message:</td><td><asp:TextBox ID="NotAvailableMessageField" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
</table>
<h2>Choice Combinations</h2>
<asp:Table ID="tblOptions" runat="server" CellPadding="3" />
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnOK" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
