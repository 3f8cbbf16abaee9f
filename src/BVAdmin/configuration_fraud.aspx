<%@ Page AutoEventWireup="false" Inherits="configuration_fraud" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Fraud Screening</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Fraud Screening</h1>
<table>
<tr><td valign="top"><h2>Blocked E-mail Addresses</h2>
<asp:ListBox ID="lstEmail" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDeleteEmail" runat="server" AlternateText="Delete Selected E-mail Addresses" /><br />
<asp:TextBox ID="EmailField" runat="server" />
<asp:ImageButton ID="btnNewEmail" runat="server" AlternateText="Add E-mail Address" /></td>
<td valign="top"><h2>Blocked Domains</h2>
<asp:ListBox ID="lstDomain" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDeleteDomain" runat="server" AlternateText="Delete Selected Domains" /><br />
<asp:TextBox ID="DomainField" runat="server" />
<asp:ImageButton ID="btnNewDomain" runat="server" AlternateText="Add Domain" /></td>
<td valign="top"><h2>Blocked IP Addresses</h2>
<asp:ListBox ID="lstIP" runat="server" Rows="10" SelectionMode="Multiple" /><br />
<asp:ImageButton ID="btnDeleteIP" runat="server" AlternateText="Delete Selected IP Addresses" /><br />
<asp:TextBox ID="IPField" runat="server" />
<asp:ImageButton ID="btnNewIP" runat="server" AlternateText="Add IP Address" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
