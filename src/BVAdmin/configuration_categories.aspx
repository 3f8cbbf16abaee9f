<%@ Page AutoEventWireup="false" Inherits="configuration_categories" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Category Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Category Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Categories</h2>
<p><asp:CheckBox ID="chkShowSubCategoriesWithProducts" runat="server" Text="Show sub categories with products" /><br />
<asp:CheckBox ID="chkShowHomeLinkInCategoryTree" runat="server" Text="Show home link in category tree" /><br />
<asp:CheckBox ID="chkMainMenuShowCategories" runat="server" Text="Show categories in main menu" /></p>
<p>Main menu maximum tabs <asp:TextBox ID="MenuMaxTabsField" runat="server" Columns="5" /></p>
<h2>Search Results</h2>
<table>
<tr><td>Display Style</td><td><bvc:SelectDropDownList ID="SearchResultsStyle" runat="server">
<asp:ListItem Value="0">Grid</asp:ListItem>
<asp:ListItem Value="1">List</asp:ListItem>
<asp:ListItem Value="2">Detail List</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Columns</td><td><asp:TextBox ID="SearchResultsColumnsField" runat="server" Columns="5" /></td></tr>
<tr><td>Rows</td><td><asp:TextBox ID="SearchResultsRowsField" runat="server" Columns="5" /></td></tr>
</table>
<h2>Pager</h2>
<table>
<tr><td>Prefix</td><td><asp:TextBox ID="PagerPrefix" runat="server" /></td></tr>
<tr><td>Spacer</td><td><asp:TextBox ID="PagerSpacer" runat="server" /></td></tr>
<tr><td>Suffix</td><td><asp:TextBox ID="PagerSuffix" runat="server" /></td></tr>
<tr><td>Next</td><td><asp:TextBox ID="PagerNext" runat="server" /></td></tr>
<tr><td>Last</td><td><asp:TextBox ID="PagerLast" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkPagerShowNextLast" runat="server" Text="Show Next and Last links" /></td></tr>
</table>
<h2>New Product Badge</h2>
<p><asp:CheckBox ID="chkNewProductBadgeAllowed" runat="server" Text="Show a badge on new products" /><br />
Products are new for <asp:TextBox ID="NewProductBadgeDaysField" runat="server" Columns="5" /> days</p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
