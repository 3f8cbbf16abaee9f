<%@ Page AutoEventWireup="false" EnableEventValidation="false" Inherits="configuration_shipping_UPS_License" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>UPS License Agreement</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inName" />
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>UPS License Agreement</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:Image ID="imgPrint" runat="server" ImageUrl="../images/blank.gif" AlternateText="Print the license agreement" onclick="window.print();" /></p>
<div><asp:Label ID="lblLicense" runat="server" /></div>
<h2>Contact Information</h2>
<table>
<tr><td>Name</td><td><asp:TextBox ID="inName" runat="server" /></td></tr>
<tr><td>Title</td><td><asp:TextBox ID="inTitle" runat="server" /></td></tr>
<tr><td>Company</td><td><asp:TextBox ID="inCompany" runat="server" /></td></tr>
<tr><td>Web Site URL</td><td><asp:TextBox ID="inURL" runat="server" /></td></tr>
<tr><td>Address</td><td><asp:TextBox ID="inAddress1" runat="server" /></td></tr>
<tr><td></td><td><asp:TextBox ID="inAddress2" runat="server" /></td></tr>
<tr><td></td><td><asp:TextBox ID="inAddress3" runat="server" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="inCity" runat="server" /></td></tr>
<tr><td>State / Province</td><td><bvc:SelectDropDownList ID="inState" runat="server" /></td></tr>
<tr><td>Postal Code</td><td><asp:TextBox ID="inZip" runat="server" /></td></tr>
<tr><td>Country</td><td><select id="inCountry" runat="server">
<option value="US">United States</option>
<option value="CA">Canada</option>
<option value="MX">Mexico</option>
<option value="GB">United Kingdom</option>
</select></td></tr>
<tr><td>Phone</td><td><asp:TextBox ID="inPhone" runat="server" /></td></tr>
<tr><td>E-mail</td><td><asp:TextBox ID="inEmail" runat="server" /></td></tr>
<tr><td>UPS Account Number</td><td><asp:TextBox ID="inUPSAccountNumber" runat="server" /></td></tr>
</table>
<p>May a UPS representative contact you about opening a UPS account?
<asp:RadioButton ID="rbContactYes" runat="server" GroupName="ContactMe" Text="Yes" />
<asp:RadioButton ID="rbContactNo" runat="server" GroupName="ContactMe" Text="No" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnAccept" runat="server" AlternateText="I Accept the License Agreement" /></p>
</td></tr></table>
</form>
</body>
</html>
