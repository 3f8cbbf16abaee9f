<%@ Page AutoEventWireup="false" Inherits="configuration_affiliate" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Affiliate Program Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Affiliate Program Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td align="right">Default Commission:</td><td><asp:TextBox ID="AffiliateCommission" runat="server" Columns="10" /></td></tr>
<tr><td align="right">Commission Type:</td><td><bvc:SelectDropDownList ID="AffiliateCommissionTypeField" runat="server">
<asp:ListItem Value="0">Percentage of Sale</asp:ListItem>
<asp:ListItem Value="1">Flat Rate per Order</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Referral Days:</td><td><asp:TextBox ID="AffiliateReferralDaysField" runat="server" Columns="5" /></td></tr>
<tr><td align="right">When Affiliates Conflict:</td><td><bvc:SelectDropDownList ID="lstAffiliateConflictMode" runat="server">
<asp:ListItem Value="0">Credit the first affiliate</asp:ListItem>
<asp:ListItem Value="1">Credit the most recent affiliate</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Query String Name:</td><td><asp:TextBox ID="AffiliateQueryStringNameField" runat="server" Columns="20" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkAffiliateSignupAllowed" runat="server" Text="Allow affiliates to sign up on the store" /></td></tr>
<tr><td align="right" valign="top">Program Introduction:</td><td><asp:TextBox ID="AffiliateIntroductionField" runat="server" Columns="60" Rows="6" TextMode="MultiLine" /></td></tr>
<tr><td align="right" valign="top">Program Terms:</td><td><asp:TextBox ID="AffiliateTermsField" runat="server" Columns="60" Rows="6" TextMode="MultiLine" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
