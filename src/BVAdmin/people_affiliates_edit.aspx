<%@ Page AutoEventWireup="false" Inherits="Users_Affiliates_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControl" Src="../AddressControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="StyleSheetSelector" Src="StyleSheetSelector.ascx" %>
<html>
<head runat="server"><title>Edit Affiliate</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Affiliate</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td align="right">Display Name:</td><td><asp:TextBox ID="DisplayNameField" runat="server" Columns="40" /></td></tr>
<tr><td align="right">Commission:</td><td><asp:TextBox ID="CommissionAmountField" runat="server" Columns="10" />
<bvc:SelectDropDownList ID="lstCommissionType" runat="server">
<asp:ListItem Value="0">Percentage of Sale</asp:ListItem>
<asp:ListItem Value="1">Flat Rate per Order</asp:ListItem>
</bvc:SelectDropDownList></td></tr>
<tr><td align="right">Referral Days:</td><td><asp:TextBox ID="ReferralDaysField" runat="server" Columns="5" /></td></tr>
<tr><td align="right">Tax ID:</td><td><asp:TextBox ID="TaxIDField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Driver's License:</td><td><asp:TextBox ID="DriversLicenseNumberField" runat="server" Columns="20" /></td></tr>
<tr><td align="right">Web Site:</td><td><asp:TextBox ID="WebSiteURLField" runat="server" Columns="40" /></td></tr>
<tr><td align="right">Affiliate Link:</td><td><asp:Label ID="lblLink" runat="server" /></td></tr>
<tr id="trAffiliateTheme" runat="server"><td align="right">Theme Style Sheet:</td><td><asp:Label ID="lblStyleSheet" runat="server" />
<asp:Label ID="lblStyleSheetMessage" runat="server" Text="None chosen: the store's own theme is shown." />
<asp:LinkButton ID="btnClearStyleSheet" runat="server" Text="Clear Style Sheet" CausesValidation="false" /></td></tr>
<tr id="trAffiliateThemePicker" runat="server"><td align="right" valign="top">Choose Theme:</td><td><uc:StyleSheetSelector ID="StyleSheetSelector1" runat="server" /></td></tr>
</table>
<h2>Address</h2>
<uc:AddressControl ID="AddressControl1" runat="server" />
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
