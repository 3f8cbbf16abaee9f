<%@ Page AutoEventWireup="false" Inherits="people_PricingLevels" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Pricing Levels</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Pricing Levels</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><th>Level</th><th>Amount</th><th>Type</th></tr>
<tr><td>Level 1</td><td><asp:TextBox ID="AmountField1" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType1" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 2</td><td><asp:TextBox ID="AmountField2" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType2" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 3</td><td><asp:TextBox ID="AmountField3" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType3" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 4</td><td><asp:TextBox ID="AmountField4" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType4" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 5</td><td><asp:TextBox ID="AmountField5" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType5" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 6</td><td><asp:TextBox ID="AmountField6" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType6" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 7</td><td><asp:TextBox ID="AmountField7" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType7" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 8</td><td><asp:TextBox ID="AmountField8" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType8" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 9</td><td><asp:TextBox ID="AmountField9" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType9" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Level 10</td><td><asp:TextBox ID="AmountField10" runat="server" Columns="10" /></td>
<td><bvc:SelectDropDownList ID="lstPricingType10" runat="server">
<asp:ListItem Value="0">% off List Price</asp:ListItem>
<asp:ListItem Value="1">% off Site Price</asp:ListItem>
<asp:ListItem Value="2">Amount off Site Price</asp:ListItem>
<asp:ListItem Value="3">% above Site Cost</asp:ListItem>
<asp:ListItem Value="4">Amount above Site Cost</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
