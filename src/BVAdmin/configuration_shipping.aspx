<%@ Page AutoEventWireup="false" Inherits="configuration_shipping" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Shipping Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Shipping Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Shipping Methods</h2>
<asp:DataGrid ID="dgShipMethods" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="Name" HeaderText="Name" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this shipping method?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnAddShipMethod" runat="server" AlternateText="Add New Shipping Method" /></p>
<h2>Handling</h2>
<table>
<tr><td align="right">Handling Fee:</td><td><asp:TextBox ID="HandlingFee" runat="server" Columns="10" /></td></tr>
<tr><td align="right" valign="top">Charged As:</td><td><asp:RadioButtonList ID="HandlingFeeType" runat="server">
<asp:ListItem Value="2">Percentage of the order total</asp:ListItem>
<asp:ListItem Value="1">Fixed amount per order</asp:ListItem>
<asp:ListItem Value="3">Amount per item</asp:ListItem>
</asp:RadioButtonList></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkTax" runat="server" Text="Charge tax on shipping" /></td></tr>
<tr><td align="right" valign="top">No Methods Message:</td><td><asp:TextBox ID="ShippingNoAvailableMethodsMessageField" runat="server" Columns="50" TextMode="MultiLine" Rows="3" /></td></tr>
</table>
<h2>Real-Time Rates</h2>
<table>
<tr><td align="right">Live Rates Provider:</td><td><bvc:SelectDropDownList ID="RealTimeProviderField" runat="server">
<asp:ListItem Value="0">None</asp:ListItem>
<asp:ListItem Value="1">UPS</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnUPS" runat="server" AlternateText="UPS Settings" />
<asp:ImageButton ID="btnUSPostal" runat="server" AlternateText="US Postal Settings" />
<asp:ImageButton ID="btnFedEx" runat="server" AlternateText="FedEx Settings" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
