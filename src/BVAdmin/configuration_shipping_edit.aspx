<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Edit Shipping Method</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Shipping Method</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td align="right"><asp:Label ID="lblName" runat="server" Text="Name:" /></td><td><asp:TextBox ID="inName" runat="server" Columns="40" /></td></tr>
<tr><td align="right">Type:</td><td><bvc:SelectDropDownList ID="lstType" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="SelectTypeButton" runat="server" AlternateText="Select Type" /></td></tr>
<tr><td align="right">Adjustment:</td><td><asp:TextBox ID="AdjustmentField" runat="server" Columns="10" />
<bvc:SelectDropDownList ID="AdjustmentTypeField" runat="server" /></td></tr>
</table>
<asp:Panel ID="LevelsPanel" runat="server">
<h2>Levels</h2>
<asp:DataGrid ID="dgLevels" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="When greater than">
<ItemTemplate><asp:Label ID="lblTotal" runat="server" Text='<%# Eval("Total") %>' /></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="TotalBox" runat="server" Columns="10" Text='<%# Eval("Total") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="charge this amount">
<ItemTemplate><%# Eval("Charge") %></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="ChargeBox" runat="server" Columns="10" Text='<%# Eval("Charge") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" ButtonType="LinkButton" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="AddNewLevelButton" runat="server" AlternateText="Add New Level" /></p>
</asp:Panel>
<h2>Countries</h2>
<table>
<tr><td>Ships to</td><td></td><td>Does not ship to</td></tr>
<tr><td><asp:ListBox ID="inCountries" runat="server" Rows="10" SelectionMode="Multiple" /></td>
<td align="center"><asp:ImageButton ID="btnDelCountry" runat="server" AlternateText="Remove Country &gt;&gt;" /><br />
<asp:ImageButton ID="btnAddCountry" runat="server" AlternateText="&lt;&lt; Add Country" /></td>
<td><asp:ListBox ID="inNOTCountries" runat="server" Rows="10" SelectionMode="Multiple" /></td></tr>
</table>
<h2>Regions</h2>
<table>
<tr><td>Ships to</td><td></td><td>Does not ship to</td></tr>
<tr><td><asp:ListBox ID="inRegions" runat="server" Rows="10" SelectionMode="Multiple" /></td>
<td align="center"><asp:ImageButton ID="btnDelRegion" runat="server" AlternateText="Remove Region &gt;&gt;" /><br />
<asp:ImageButton ID="btnAddRegion" runat="server" AlternateText="&lt;&lt; Add Region" /></td>
<td><asp:ListBox ID="inNOTRegions" runat="server" Rows="10" SelectionMode="Multiple" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
