<%@ Page AutoEventWireup="false" Inherits="Products_ProductProperties" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Product Properties</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Product Properties</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>New property of type
<asp:DropDownList ID="lstProductType" runat="server">
<asp:ListItem Value="1">Text</asp:ListItem>
<asp:ListItem Value="2">Currency</asp:ListItem>
<asp:ListItem Value="3">Date</asp:ListItem>
<asp:ListItem Value="4">Multiple Choice</asp:ListItem>
</asp:DropDownList>
<asp:ImageButton ID="btnNew" runat="server" AlternateText="New Property" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="PropertyName" HeaderText="Name" />
<asp:BoundColumn DataField="DisplayName" HeaderText="Display Name" />
<asp:TemplateColumn HeaderText="Type">
<ItemTemplate><asp:Label ID="TypeCode" runat="server" Text='<%# Eval("TypeCode") %>' /></ItemTemplate>
</asp:TemplateColumn>
<asp:ButtonColumn CommandName="Edit" Text="Edit" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
