<%@ Page AutoEventWireup="false" Inherits="products_categories_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Edit Category</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Category</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" />
<table>
<tr><td>Name</td><td><asp:TextBox ID="NameField" runat="server" Columns="40" /></td></tr>
<tr><td valign="top">Description</td><td><asp:TextBox ID="DescriptionField" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /></td></tr>
<tr><td>Meta Title</td><td><asp:TextBox ID="MetaTitleField" runat="server" Columns="60" /></td></tr>
<tr><td>Meta Keywords</td><td><asp:TextBox ID="MetaKeywordsField" runat="server" Columns="60" /></td></tr>
<tr><td>Meta Description</td><td><asp:TextBox ID="MetaDescriptionField" runat="server" Columns="60" /></td></tr>
<tr><td>Image</td><td><asp:TextBox ID="ImageField" runat="server" Columns="40" />
<asp:ImageButton ID="btnSelectBackground" runat="server" AlternateText="Select Image" /></td></tr>
<tr><td>Banner Image</td><td><asp:TextBox ID="BannerImageField" runat="server" Columns="40" />
<asp:ImageButton ID="btnSelectBanner" runat="server" AlternateText="Select Banner Image" /></td></tr>
<tr><td>Menu Image (Off)</td><td><asp:TextBox ID="MenuOffImageURLField" runat="server" Columns="40" />
<asp:ImageButton ID="btnSelectMenuOff" runat="server" AlternateText="Select Menu Off Image" /></td></tr>
<tr><td>Menu Image (On)</td><td><asp:TextBox ID="MenuOnImageURLField" runat="server" Columns="40" />
<asp:ImageButton ID="btnSelectMenuOn" runat="server" AlternateText="Select Menu On Image" /></td></tr>
</table>
<h2>Products Come From</h2>
<table>
<tr><td><asp:RadioButton ID="rbSourceManual" runat="server" GroupName="Source" Text="Manual Selection" /></td>
<td><asp:ImageButton ID="btnSelectProducts" runat="server" AlternateText="Select Products" /></td></tr>
<tr><td><asp:RadioButton ID="rbSourcePrice" runat="server" GroupName="Source" Text="Price Range" /></td>
<td>From <asp:TextBox ID="PriceLowField" runat="server" Columns="8" /> To <asp:TextBox ID="PriceHighField" runat="server" Columns="8" /></td></tr>
<tr><td><asp:RadioButton ID="rbSourceManufacturer" runat="server" GroupName="Source" Text="Manufacturer" /></td>
<td><bvc:SelectDropDownList ID="lstManufacturer" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbSourceVendor" runat="server" GroupName="Source" Text="Vendor" /></td>
<td><bvc:SelectDropDownList ID="lstVendor" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbSourceType" runat="server" GroupName="Source" Text="Product Type" /></td>
<td><bvc:SelectDropDownList ID="lstType" runat="server" /></td></tr>
<tr><td><asp:RadioButton ID="rbSourceLatest" runat="server" GroupName="Source" Text="Latest Products" /></td>
<td>Count <asp:TextBox ID="LatestProductCountField" runat="server" Columns="5" /></td></tr>
</table>
<h2>Display</h2>
<table>
<tr><td><asp:RadioButton ID="rbDisplayGrid" runat="server" GroupName="Display" Text="Grid" /></td>
<td>Columns <asp:TextBox ID="ColumnsField" runat="server" Columns="5" />
<asp:RangeValidator ID="ColumnsValidator" runat="server" ControlToValidate="ColumnsField" Type="Integer" MinimumValue="1" MaximumValue="10" ErrorMessage="Grid columns must be a number from 1 to 10" Text="*" />
Rows <asp:TextBox ID="RowsField" runat="server" Columns="5" />
<asp:RangeValidator ID="RangeValidator1" runat="server" ControlToValidate="RowsField" Type="Integer" MinimumValue="1" MaximumValue="100" ErrorMessage="Grid rows must be a number from 1 to 100" Text="*" /></td></tr>
<tr><td><asp:RadioButton ID="rbDisplayList" runat="server" GroupName="Display" Text="List" /></td>
<td>Items per page <asp:TextBox ID="ListSizeField" runat="server" Columns="5" /></td></tr>
<tr><td><asp:RadioButton ID="rbDisplayDetailList" runat="server" GroupName="Display" Text="Detail List" /></td>
<td>Items per page <asp:TextBox ID="DetailListSizeField" runat="server" Columns="5" /></td></tr>
</table>
<p><asp:CheckBox ID="chkShowTitle" runat="server" Text="Show Title" /><br />
<asp:CheckBox ID="chkShowDescription" runat="server" Text="Show Description" /><br />
<asp:CheckBox ID="chkShowInTopMenu" runat="server" Text="Show In Top Menu" /><br />
<asp:CheckBox ID="chkHidden" runat="server" Text="Hidden" /></p>
<h2>Custom Page</h2>
<p><asp:CheckBox ID="chkCustomPageOn" runat="server" Text="Use Custom Page" /><br />
URL <asp:TextBox ID="CustomPageURLField" runat="server" Columns="60" /><br />
<asp:CheckBox ID="chkCustomPageNewWindow" runat="server" Text="Open In New Window" /></p>
<p><asp:ImageButton ID="CancelButton" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="SaveButton" runat="server" AlternateText="Save Changes" /></p>
</form>
</body>
</html>
