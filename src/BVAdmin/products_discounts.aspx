<%@ Page AutoEventWireup="false" Inherits="discounts" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Discounts</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Discounts</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:Label ID="lblResponse" runat="server" /></p>
<p><asp:ImageButton ID="btnAddDiscount" runat="server" AlternateText="Add New Discount" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ApplyTo" HeaderText="Applies To" />
<asp:BoundColumn DataField="CouponCode" HeaderText="Coupon Code" />
<asp:BoundColumn DataField="Amount" HeaderText="Amount" DataFormatString="{0:0.00}" />
<asp:BoundColumn DataField="StartDate" HeaderText="Starts" DataFormatString="{0:d}" />
<asp:BoundColumn DataField="EndDate" HeaderText="Ends" DataFormatString="{0:d}" />
<asp:HyperLinkColumn Text="Edit" DataNavigateUrlField="ID" DataNavigateUrlFormatString="products_discounts_edit.aspx?id={0}" />
<asp:TemplateColumn><ItemTemplate><mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this discount?" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
