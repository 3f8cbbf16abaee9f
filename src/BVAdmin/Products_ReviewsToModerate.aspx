<%@ Page AutoEventWireup="false" Inherits="Products_ReviewsToModerate" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Reviews to Moderate</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Reviews to Moderate</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgReviews" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ProductName" HeaderText="Product" />
<asp:BoundColumn DataField="ReviewDate" HeaderText="Date" />
<asp:BoundColumn DataField="Rating" HeaderText="Rating" />
<asp:BoundColumn DataField="Description" HeaderText="Review" />
<asp:ButtonColumn CommandName="Update" Text="Approve" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" ButtonType="LinkButton" />
<asp:TemplateColumn>
<ItemTemplate><mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete Review" Message="Delete this review?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
