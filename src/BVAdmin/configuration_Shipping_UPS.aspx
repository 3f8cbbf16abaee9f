<%@ Page AutoEventWireup="false" Inherits="configuration_shipping_UPS" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>UPS Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>UPS Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<h2>Registration</h2>
<p><asp:Label ID="lblStatus" runat="server" /></p>
<table>
<tr><td>License Number</td><td><asp:Label ID="lblUPSLicense" runat="server" /></td></tr>
<tr><td>User Name</td><td><asp:Label ID="lblUPSUsername" runat="server" /></td></tr>
<tr><td>Password</td><td><asp:Label ID="lblUPSPassword" runat="server" /></td></tr>
</table>
<p><asp:ImageButton ID="btnUPSLicense" runat="server" AlternateText="Apply for a UPS License" /></p>
<h2>Account</h2>
<table>
<tr><td>UPS Account Number</td><td><asp:TextBox ID="AccountNumberField" runat="server" /></td></tr>
<tr><td>Default Account Number</td><td><asp:TextBox ID="DefaultAccountNumberField" runat="server" /></td></tr>
<tr><td>Default Service</td><td><bvc:SelectDropDownList ID="DefaultServiceField" runat="server">
<asp:ListItem Value="3">UPS Ground</asp:ListItem>
<asp:ListItem Value="12">UPS 3 Day Select</asp:ListItem>
<asp:ListItem Value="2">UPS 2nd Day Air</asp:ListItem>
<asp:ListItem Value="59">UPS 2nd Day Air A.M.</asp:ListItem>
<asp:ListItem Value="13">UPS Next Day Air Saver</asp:ListItem>
<asp:ListItem Value="1">UPS Next Day Air</asp:ListItem>
<asp:ListItem Value="14">UPS Next Day Air Early A.M.</asp:ListItem>
<asp:ListItem Value="11">UPS Standard</asp:ListItem>
<asp:ListItem Value="65">UPS Saver</asp:ListItem>
<asp:ListItem Value="8">UPS Worldwide Expedited</asp:ListItem>
<asp:ListItem Value="7">UPS Worldwide Express</asp:ListItem>
<asp:ListItem Value="54">UPS Worldwide Express Plus</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Default Packaging</td><td><bvc:SelectDropDownList ID="DefaultPackagingField" runat="server">
<asp:ListItem Value="2">Your Packaging</asp:ListItem>
<asp:ListItem Value="1">UPS Letter</asp:ListItem>
<asp:ListItem Value="3">UPS Tube</asp:ListItem>
<asp:ListItem Value="4">UPS Pak</asp:ListItem>
<asp:ListItem Value="21">UPS Express Box</asp:ListItem>
<asp:ListItem Value="24">UPS 25 KG Box</asp:ListItem>
<asp:ListItem Value="25">UPS 10 KG Box</asp:ListItem>
<asp:ListItem Value="30">Pallet</asp:ListItem>
<asp:ListItem Value="0">Unknown</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Default Payment</td><td><bvc:SelectDropDownList ID="DefaultPaymentField" runat="server">
<asp:ListItem Value="0">Bill Shipper</asp:ListItem>
<asp:ListItem Value="1">Bill Receiver</asp:ListItem>
<asp:ListItem Value="2">Bill Third Party</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Tracking URL</td><td><asp:TextBox ID="inURL_UPS" runat="server" Columns="60" /></td></tr>
</table>
<h2>Real-Time Rates</h2>
<table>
<tr><td>Pickup Type</td><td><bvc:SelectDropDownList ID="lstUPSRatePickupType" runat="server">
<asp:ListItem Value="1">Daily Pickup</asp:ListItem>
<asp:ListItem Value="3">Customer Counter</asp:ListItem>
<asp:ListItem Value="6">One Time Pickup</asp:ListItem>
<asp:ListItem Value="7">On Call Air</asp:ListItem>
<asp:ListItem Value="11">Suggested Retail Rates</asp:ListItem>
<asp:ListItem Value="19">Letter Center</asp:ListItem>
<asp:ListItem Value="20">Air Service Center</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td>Package Type</td><td><bvc:SelectDropDownList ID="lstUPSRatePackageType" runat="server">
<asp:ListItem Value="2">Your Packaging</asp:ListItem>
<asp:ListItem Value="1">UPS Letter</asp:ListItem>
<asp:ListItem Value="3">UPS Tube</asp:ListItem>
<asp:ListItem Value="4">UPS Pak</asp:ListItem>
<asp:ListItem Value="21">UPS Express Box</asp:ListItem>
<asp:ListItem Value="24">UPS 25 KG Box</asp:ListItem>
<asp:ListItem Value="25">UPS 10 KG Box</asp:ListItem>
<asp:ListItem Value="30">Pallet</asp:ListItem>
<asp:ListItem Value="0">Unknown</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkUPSRatesResidential" runat="server" Text="Rate as residential deliveries" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
