<%@ Page AutoEventWireup="false" Inherits="products_products_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Edit Product</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Edit Product <asp:Label ID="lblProductID" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Panel ID="pnlMain" runat="server">
<table id="tblGeneral" runat="server">
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkActive" runat="server" Text="Active" /></td></tr>
<tr><td align="right">Name:</td><td><asp:TextBox ID="ProductNameField" runat="server" Columns="50" />
<asp:RequiredFieldValidator ID="valName" runat="server" ControlToValidate="ProductNameField" ErrorMessage="Please enter a product name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td align="right" valign="top">Short Description:</td><td><asp:TextBox ID="ShortDescriptionField" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td align="right" valign="top">Long Description:</td><td><asp:TextBox ID="LongDescriptionField" runat="server" TextMode="MultiLine" Rows="10" Columns="50" /></td></tr>
<tr><td align="right">List Price:</td><td><asp:TextBox ID="ListPriceField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ListPriceField" ErrorMessage="Please enter a list price" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="ListPriceField" ValidationExpression="\d*\.?\d*" ErrorMessage="The list price must be a number" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td align="right">Site Price:</td><td><asp:TextBox ID="SitePriceField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="SitePriceField" ErrorMessage="Please enter a site price" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="SitePriceField" ValidationExpression="\d*\.?\d*" ErrorMessage="The site price must be a number" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td align="right">Site Cost:</td><td><asp:TextBox ID="SiteCostField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="SiteCostField" ErrorMessage="Please enter a site cost" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="SiteCostField" ValidationExpression="\d*\.?\d*" ErrorMessage="The site cost must be a number" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td align="right">Minimum Qty:</td><td><asp:TextBox ID="MinimumQtyField" runat="server" Columns="5" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="MinimumQtyField" ErrorMessage="Please enter a minimum quantity" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="ValNumeric1" runat="server" ControlToValidate="MinimumQtyField" ValidationExpression="\d+" ErrorMessage="The minimum quantity must be a whole number" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td align="right">Choice Display:</td><td><bvc:SelectDropDownList ID="lstVariantDisplayMode" runat="server">
<asp:ListItem Value="0">Individual Fields</asp:ListItem>
<asp:ListItem Value="1">Grid By Rows</asp:ListItem>
<asp:ListItem Value="2">Grid By Columns</asp:ListItem>
<asp:ListItem Value="3">Automatic</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkGiftWrapAllowed" runat="server" Text="Gift Wrap Allowed" /></td></tr>
<tr><td align="right">Tax Class:</td><td><bvc:SelectDropDownList ID="lstTaxClass" runat="server" /></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkTaxExempt" runat="server" Text="Tax Exempt" /></td></tr>
<tr><td align="right">Weight:</td><td><asp:TextBox ID="ShippingWeightField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Length:</td><td><asp:TextBox ID="ShippingLengthField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Width:</td><td><asp:TextBox ID="ShippingWidthField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Height:</td><td><asp:TextBox ID="ShippingHeightField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Extra Ship Fee:</td><td><asp:TextBox ID="ExtraShipFeeField" runat="server" Columns="10" /></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkNonShipping" runat="server" Text="Non-Shipping Product" /></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkShipSeparately" runat="server" Text="Ships Separately" /></td></tr>
<tr><td align="right" valign="top">Ships From:</td><td>
<asp:RadioButton ID="rbDropShipStore" runat="server" GroupName="DropShipMode" Text="Store" /><br />
<asp:RadioButton ID="rbDropShipVendor" runat="server" GroupName="DropShipMode" Text="Vendor" /><br />
<asp:RadioButton ID="rbDropShipManufacturer" runat="server" GroupName="DropShipMode" Text="Manufacturer" /></td></tr>
<tr><td align="right">Vendor:</td><td><bvc:SelectDropDownList ID="lstVendors" runat="server" /></td></tr>
<tr><td align="right">Manufacturer:</td><td><bvc:SelectDropDownList ID="lstManufacturers" runat="server" /></td></tr>
<tr><td align="right">Meta Title:</td><td><asp:TextBox ID="MetaTitleField" runat="server" Columns="50" /></td></tr>
<tr><td align="right">Meta Keywords:</td><td><asp:TextBox ID="MetaKeywordsField" runat="server" Columns="50" /></td></tr>
<tr><td align="right" valign="top">Meta Description:</td><td><asp:TextBox ID="MetaDescriptionField" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</asp:Panel>
<table id="tblAmazon" runat="server" visible="false">
<tr><td align="right">Name:</td><td><asp:Label ID="lblAmazonProductName" runat="server" /></td></tr>
<tr><td align="right">List Price:</td><td><asp:Label ID="lblAmazonListPrice" runat="server" /></td></tr>
<tr><td align="right">Site Price:</td><td><asp:Label ID="lblAmazonSitePrice" runat="server" /></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:CheckBox ID="chkAmazonActive" runat="server" Text="Active" /></td></tr>
<tr><td align="right">Meta Title:</td><td><asp:TextBox ID="MetaTitleAmazon" runat="server" Columns="50" /></td></tr>
<tr><td align="right">Meta Keywords:</td><td><asp:TextBox ID="MetaKeywordsAmazon" runat="server" Columns="50" /></td></tr>
<tr><td align="right" valign="top">Meta Description:</td><td><asp:TextBox ID="MetaDescriptionAmazon" runat="server" TextMode="MultiLine" Rows="3" Columns="50" /></td></tr>
<tr><td align="right">&nbsp;</td><td><asp:ImageButton ID="btnCancelAmazon" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSaveAmazon" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="ProductNameField" />
</td></tr></table>
</form>
</body>
</html>
