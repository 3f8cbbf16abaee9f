<%@ Page AutoEventWireup="false" Inherits="productinfo1" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<%@ Register TagPrefix="uc" TagName="ContentColumn" Src="ContentColumn.ascx" %>
<%@ Register TagPrefix="uc" TagName="RelatedItems" Src="RelatedItems.ascx" %>
<%@ Register TagPrefix="uc" TagName="EmailThisPage" Src="email_this_page.ascx" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<table width="100%"><tr>
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /><uc:ContentColumn ID="ContentColumn5" runat="server" ColumnNumber="5" /></td>
<td valign="top">
<bvc:WebPageMessage ID="msg" runat="server" />
<table id="ProductPageContainer" runat="server">
<tr>
<td valign="top"><a id="ZoomLink" runat="server"><asp:Image ID="MainImage" runat="server" AlternateText="" /><br /><asp:Image ID="imgZoom" runat="server" AlternateText="More Pictures" /></a></td>
<td valign="top">
<h1><asp:Label ID="lblName" runat="server" /></h1>
<asp:Label ID="lblSKUTitle" runat="server" /> <asp:Label ID="lblSKU" runat="server" />
<table>
<tr id="trListPrice" runat="server"><td><asp:Label ID="lblListPriceName" runat="server" /></td><td><asp:Label ID="lblListPrice" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblSitePriceName" runat="server" /></td><td><asp:Label ID="lblSitePrice" runat="server" /></td></tr>
<tr id="trYouSave" runat="server"><td><asp:Label ID="lblYouSaveLabel" runat="server" Text="You Save:" /></td><td><asp:Label ID="lblYouSave" runat="server" /></td></tr>
</table>
<asp:Table ID="tblOptions" runat="server" />
<asp:Label ID="lblQuantity" runat="server" Text="Quantity:" /> <asp:TextBox ID="inQty" runat="server" Columns="5" />
<asp:RequiredFieldValidator ID="valQty" runat="server" ControlToValidate="inQty" ErrorMessage="Please enter a quantity" />
<asp:RegularExpressionValidator ID="val2Qty" runat="server" ControlToValidate="inQty" ValidationExpression="\d+" ErrorMessage="Quantity must be a whole number" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<table><tr>
<td><asp:ImageButton ID="btnAddButton" runat="server" AlternateText="Add to Cart" /><asp:Literal ID="AmazonBuyLink" runat="server" /></td>
<td id="tdWishList" runat="server"><asp:ImageButton ID="WishListButton" runat="server" AlternateText="Add to Wish List" CausesValidation="False" /></td>
</tr></table>
<uc:EmailThisPage ID="EmailThisPage1" runat="server" />
<asp:Panel ID="pnlVolumeDiscounts" runat="server">
<asp:Label ID="lblVolumeDiscounts" runat="server" Text="Volume Discounts" />
<asp:DataGrid ID="dgVolumeDiscounts" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:BoundColumn DataField="Qty" HeaderText="Quantity" />
<asp:BoundColumn DataField="Price" HeaderText="Price" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
</asp:Panel>
</td>
</tr>
<tr>
<td colspan="2"><asp:Label ID="lblDescription" runat="server" /><ul id="lstProperties" runat="server"></ul></td>
</tr>
<tr>
<td colspan="2"><uc:RelatedItems ID="RelatedItems1" runat="server" /></td>
</tr>
</table>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
