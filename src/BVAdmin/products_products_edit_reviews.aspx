<%@ Page AutoEventWireup="false" Inherits="products_products_edit_reviews" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Reviews</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Reviews: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgReviews" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ReviewDate" HeaderText="Date" />
<asp:BoundColumn DataField="Rating" HeaderText="Rating" />
<asp:BoundColumn DataField="Approved" HeaderText="Approved" />
<asp:BoundColumn DataField="Description" HeaderText="Review" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" ButtonType="LinkButton" />
<asp:TemplateColumn>
<ItemTemplate><mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete Review" Message="Delete this review?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
