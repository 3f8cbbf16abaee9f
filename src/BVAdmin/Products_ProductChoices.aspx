<%@ Page AutoEventWireup="false" Inherits="Products_ProductChoices" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Shared Choices</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Shared Choices</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>New choice of type
<asp:DropDownList ID="lstChoiceType" runat="server">
<asp:ListItem Value="1">Text Input</asp:ListItem>
<asp:ListItem Value="2">Drop Down List</asp:ListItem>
<asp:ListItem Value="8">Radio Button List</asp:ListItem>
<asp:ListItem Value="9">HTML Area</asp:ListItem>
<asp:ListItem Value="21">Accessory Checkbox</asp:ListItem>
<asp:ListItem Value="22">Accessory Radio Button List</asp:ListItem>
<asp:ListItem Value="23">Accessory Drop Down List</asp:ListItem>
</asp:DropDownList>
<asp:ImageButton ID="btnNew" runat="server" AlternateText="New Shared Choice" /></p>
<asp:DataGrid ID="dgChoices" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<mb:RowSelectorColumn AllowSelectAll="true" />
<asp:BoundColumn DataField="PropertyName" HeaderText="Name" />
<asp:BoundColumn DataField="DisplayName" HeaderText="Display Name" />
<asp:BoundColumn DataField="TypeCodeName" HeaderText="Type" />
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnEdit" runat="server" AlternateText="Edit Selected Choice" />
<asp:ImageButton ID="btnDelete" runat="server" AlternateText="Delete Selected Choices" /></p>
<p>Clone the selected choice as
<asp:TextBox ID="CloneIDField" runat="server" />
<asp:ImageButton ID="btnClone" runat="server" AlternateText="Clone Selected Choice" /></p>
</form>
</body>
</html>
