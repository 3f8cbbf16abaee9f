<%@ Page AutoEventWireup="false" Inherits="configuration_countries_regions" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Regions</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Regions</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>Country: <asp:DropDownList ID="lstCountries" runat="server" AutoPostBack="true" />
<asp:ImageButton ID="btnGo" runat="server" AlternateText="Go" /></p>
<asp:DataGrid ID="dgRegions" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:EditCommandColumn EditText="Edit" UpdateText="Update" CancelText="Cancel" ButtonType="LinkButton" />
<asp:TemplateColumn HeaderText="Name">
<ItemTemplate><%# Eval("Name") %></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="name" runat="server" Text='<%# Eval("Name") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Abbreviation">
<ItemTemplate><%# Eval("Abbreviation") %></ItemTemplate>
<EditItemTemplate><asp:TextBox ID="abbreviation" runat="server" Text='<%# Eval("Abbreviation") %>' /></EditItemTemplate>
</asp:TemplateColumn>
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
</asp:DataGrid>
<h2>Add New Region</h2>
<table>
<tr><td>Name</td><td><asp:TextBox ID="inName" runat="server" /></td></tr>
<tr><td>Abbreviation</td><td><asp:TextBox ID="inAbbreviation" runat="server" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="btnAddNewRegion" runat="server" AlternateText="Add New Region" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
