<%@ Page AutoEventWireup="false" Inherits="Products_ProductChoices_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Edit Choice</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Edit Choice</h1>
<bvc:WebPageMessage ID="WebPageMessage1" runat="server" />
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Name</td><td><asp:TextBox ID="PropertyNameField" runat="server" Columns="40" /></td></tr>
<tr><td>Display Name</td><td><asp:TextBox ID="DisplayNameField" runat="server" Columns="40" /></td></tr>
</table>
<asp:Panel ID="pnlColumns" runat="server">
<p>Columns <asp:TextBox ID="TextColumnsField" runat="server" Columns="5" /></p>
</asp:Panel>
<asp:Panel ID="pnlTextBox" runat="server">
<p>Rows <asp:TextBox ID="TextRowsField" runat="server" Columns="5" /></p>
<p><asp:CheckBox ID="chkTextWrap" runat="server" Text="Wrap Text" /></p>
<p><asp:CheckBox ID="chkRequired" runat="server" Text="Required" /></p>
</asp:Panel>
<asp:Panel ID="pnlHtmlArea" runat="server">
<p>HTML<br />
<asp:TextBox ID="HtmlField" runat="server" TextMode="MultiLine" Rows="10" Columns="60" /></p>
</asp:Panel>
<asp:Panel ID="pnlItems" runat="server">
<h2>Items</h2>
<asp:DataGrid ID="dgItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="DisplayText" HeaderText="Text" />
<asp:BoundColumn DataField="PriceAdjustment" HeaderText="Price Adjustment" />
<asp:BoundColumn DataField="Selected" HeaderText="Default" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Update" Text="Move Up" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Cancel" Text="Move Down" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnNew" runat="server" AlternateText="New Item" /></p>
</asp:Panel>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnOK" runat="server" AlternateText="OK" /></p>
</form>
</body>
</html>
