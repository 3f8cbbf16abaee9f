<%@ Page AutoEventWireup="false" Inherits="Sales_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="ProductPicker" Src="ProductPicker.ascx" %>
<html>
<head runat="server"><title>Edit Sale</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Sale</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td valign="top">Sale Type:</td><td>
<asp:RadioButton ID="rbSaleTypeStoreWide" runat="server" GroupName="SaleType" Text="Store-Wide Sale" AutoPostBack="true" /><br />
<asp:RadioButton ID="rbSaleTypeCategory" runat="server" GroupName="SaleType" Text="Category Sale" AutoPostBack="true" /><br />
<asp:RadioButton ID="rbSaleTypeProduct" runat="server" GroupName="SaleType" Text="Product Sale" AutoPostBack="true" /></td></tr>
<tr id="trCategory" runat="server"><td colspan="2"></td></tr>
<tr><td>Start Date:</td><td><asp:TextBox ID="inStartDate" runat="server" Columns="12" />
<asp:ImageButton ID="btnPickStartDate" runat="server" AlternateText="Pick Start Date" CausesValidation="false" />
<asp:Label ID="lblServerTime1" runat="server" />
<asp:Calendar ID="calStartDate" runat="server" Visible="false" /></td></tr>
<tr><td>End Date:</td><td><asp:TextBox ID="inEndDate" runat="server" Columns="12" />
<asp:ImageButton ID="btnPickEndDate" runat="server" AlternateText="Pick End Date" CausesValidation="false" />
<asp:Label ID="lblServerTime2" runat="server" />
<asp:Calendar ID="calEndDate" runat="server" Visible="false" /></td></tr>
<tr><td valign="top">Discount:</td><td>
<asp:RadioButtonList ID="DiscountTypeList" runat="server" AutoPostBack="true">
<asp:ListItem Value="0">Percent off List Price</asp:ListItem>
<asp:ListItem Value="1" Selected="True">Percent off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">Percent above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</asp:RadioButtonList></td></tr>
<tr><td>Amount:</td><td><asp:TextBox ID="AmountField" runat="server" Columns="10" /> <asp:Label ID="amountLabel" runat="server" Text="percent" /></td></tr>
<tr><td>&nbsp;</td><td><asp:CheckBox ID="chkAllowSaleBelowCost" runat="server" Text="Allow sale prices below site cost" /></td></tr>
</table>
<asp:Panel ID="pnlCategories" runat="server">
<h2>Categories</h2>
<table>
<tr><td valign="top">In this sale:<br /><asp:ListBox ID="CategoriesField" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDelCategories" runat="server" AlternateText="Remove Selected Categories" /></td>
<td valign="top">Other categories:<br /><asp:ListBox ID="lstCategories" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnAddCategories" runat="server" AlternateText="Add Selected Categories" /></td></tr>
</table>
</asp:Panel>
<asp:Panel ID="pnlProducts" runat="server">
<h2>Products</h2>
<table>
<tr><td valign="top">In this sale:<br /><asp:ListBox ID="ProductsField" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDelProducts" runat="server" AlternateText="Remove Selected Products" /></td>
<td valign="top"><uc:ProductPicker ID="ProductPicker1" runat="server" /><br />
<asp:ImageButton ID="btnAddProducts" runat="server" AlternateText="Add Selected Products" /></td></tr>
</table>
</asp:Panel>
<p><asp:ImageButton ID="CancelButton" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="SaveButton" runat="server" AlternateText="Save Changes" /></p>
</form>
</body>
</html>
