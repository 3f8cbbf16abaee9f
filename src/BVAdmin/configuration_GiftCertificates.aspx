<%@ Page AutoEventWireup="false" Inherits="configuration_GiftCertificates" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Gift Certificate Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Gift Certificates</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:CheckBox ID="chkAllowGiftCertificates" runat="server" Text="Allow gift certificates" /></p>
<table>
<tr><td>Minimum amount</td><td><asp:TextBox ID="MinimumAmountField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator6" runat="server" ControlToValidate="MinimumAmountField" ErrorMessage="Please enter the minimum amount" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Maximum amount</td><td><asp:TextBox ID="MaximumAmountField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator7" runat="server" ControlToValidate="MaximumAmountField" ErrorMessage="Please enter the maximum amount" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
