<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_FedEx" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>FedEx Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>FedEx Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Account Number</td><td><asp:TextBox ID="FedExAccountNumberField" runat="server" /></td></tr>
<tr><td>Meter Number</td><td><asp:TextBox ID="FedExMeterNumberField" runat="server" /> <a href="fedexmeter.aspx">Get a meter number</a></td></tr>
<tr><td>Service URL</td><td><asp:TextBox ID="FedExServiceURLField" runat="server" Columns="60" /></td></tr>
<tr><td>Drop Off Type</td><td><bvc:SelectDropDownList ID="lstFedExDropOffType" runat="server">
<asp:ListItem Value="REGULARPICKUP">Regular Pickup</asp:ListItem>
<asp:ListItem Value="REQUESTCOURIER">Request Courier</asp:ListItem>
<asp:ListItem Value="DROPBOX">Drop Box</asp:ListItem>
<asp:ListItem Value="BUSINESSSERVICECENTER">Business Service Center</asp:ListItem>
<asp:ListItem Value="STATION">Station</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkFedExAlwaysUseResidential" runat="server" Text="Always rate as residential deliveries" /></td></tr>
<tr><td>Tracking URL</td><td><asp:TextBox ID="inURL_FedEx" runat="server" Columns="60" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
