<%@ Page AutoEventWireup="false" Inherits="configuration_taxes_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Edit Tax</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Tax</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Country:</td><td><bvc:SelectDropDownList ID="lstCountry" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>State/Region:</td><td><bvc:SelectDropDownList ID="lstRegion" runat="server" /></td></tr>
<tr><td>Zip/Postal Code:</td><td><asp:TextBox ID="PostalCodeField" runat="server" /> (blank for all)</td></tr>
<tr><td>Tax Class:</td><td><bvc:SelectDropDownList ID="lstTaxClass" runat="server" /></td></tr>
<tr><td>Rate (%):</td><td><asp:TextBox ID="RateField" runat="server" Columns="8" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></td></tr>
</table>
</td></tr></table>
</form>
</body>
</html>
