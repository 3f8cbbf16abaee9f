<%@ Page AutoEventWireup="false" Inherits="Sales" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Sales</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Sales</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Label ID="lblResponse" runat="server" />
<p><asp:ImageButton ID="btnAddDiscount" runat="server" AlternateText="Add New Sale" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Sale"><ItemTemplate><asp:Label ID="DetailsLabel" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="StartDate" HeaderText="Starts" />
<asp:BoundColumn DataField="EndDate" HeaderText="Ends" />
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" CausesValidation="false" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this sale?" CausesValidation="false" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
