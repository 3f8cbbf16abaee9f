<%@ Page AutoEventWireup="false" Inherits="Products_ProductProperties_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Edit Property</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Property</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Name</td><td><asp:TextBox ID="PropertyNameField" runat="server" Columns="40" /></td></tr>
<tr><td>Display Name</td><td><asp:TextBox ID="DisplayNameField" runat="server" Columns="40" /></td></tr>
<tr><td>Type</td><td><asp:DropDownList ID="lstProductType" runat="server" AutoPostBack="true">
<asp:ListItem Value="1">Text</asp:ListItem>
<asp:ListItem Value="2">Currency</asp:ListItem>
<asp:ListItem Value="3">Date</asp:ListItem>
<asp:ListItem Value="4">Multiple Choice</asp:ListItem>
</asp:DropDownList></td></tr>
</table>
<asp:Panel ID="pnlChoices" runat="server">
<h2>Choices</h2>
<asp:DataGrid ID="dgChoices" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ChoiceName" HeaderText="Choice" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Update" Text="Move Up" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Cancel" Text="Move Down" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<p><asp:TextBox ID="NewChoiceField" runat="server" Columns="30" />
<asp:ImageButton ID="btnAddChoice" runat="server" AlternateText="Add Choice" /></p>
<p>Default <bvc:SelectDropDownList ID="lstDefault" runat="server" /></p>
</asp:Panel>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOK" runat="server" AlternateText="OK" /></p>
</form>
</body>
</html>
