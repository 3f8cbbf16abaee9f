<%@ Page AutoEventWireup="false" Inherits="FedExMeterNumber" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>FedEx Meter Number</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>FedEx Meter Number</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p>Current meter number: <asp:Label ID="lblCurrentMeterNumber" runat="server" /></p>
<table>
<tr><td>FedEx Account Number</td><td><asp:TextBox ID="AccountNumber" runat="server" /></td></tr>
<tr><td>Contact Name</td><td><asp:TextBox ID="ContactName" runat="server" /></td></tr>
<tr><td>Company Name</td><td><asp:TextBox ID="CompanyName" runat="server" /></td></tr>
<tr><td>Address</td><td><asp:TextBox ID="Address" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="CityName" runat="server" /></td></tr>
<tr><td>State Code</td><td><asp:TextBox ID="StateCode" runat="server" Columns="4" /></td></tr>
<tr><td>Postal Code</td><td><asp:TextBox ID="PostalCode" runat="server" Columns="10" /></td></tr>
<tr><td>Country Code</td><td><asp:TextBox ID="CountryCode" runat="server" Columns="4" /></td></tr>
<tr><td>Phone Number</td><td><asp:TextBox ID="PhoneNumber" runat="server" /></td></tr>
<tr><td>E-mail Address</td><td><asp:TextBox ID="EmailAddress" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnGo" runat="server" Text="Get Meter Number" OnClick="btnGo_Click" /></p>
</td></tr></table>
</form>
</body>
</html>
