<%@ Page AutoEventWireup="false" Inherits="cart" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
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
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /></td>
<td valign="top">
<h1><asp:Label ID="TitleLabel" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Label ID="lblcart" runat="server" />
<asp:Table ID="tblItems" runat="server" />
<asp:Label ID="lblGiftWrapCharge" runat="server" /><br />
<asp:Label ID="lblSubTotal" runat="server" /><br />
<asp:Label ID="lblMakeChanges" runat="server" />
<asp:ImageButton ID="btnUpdateTotals" runat="server" AlternateText="Update Totals" /><br />
<asp:ImageButton ID="btnContinueShopping" runat="server" AlternateText="Continue Shopping" />
<asp:ImageButton ID="btnCheckout" runat="server" AlternateText="Checkout" />
<br />
<asp:Label ID="lblWishList" runat="server" />
<asp:DataGrid ID="dgWishList" runat="server" AutoGenerateColumns="False" DataKeyField="ProductID" ShowHeader="False">
<Columns>
<asp:TemplateColumn></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Remove from Wish List" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
