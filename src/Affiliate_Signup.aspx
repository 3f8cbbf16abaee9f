<%@ Page AutoEventWireup="false" Inherits="Affiliate_Signup" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControl" Src="AddressControl.ascx" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<table width="100%"><tr>
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /></td>
<td valign="top" width="100%">
<div><asp:HyperLink ID="TrailHomeLink" runat="server" NavigateUrl="~/default.aspx" Text="Home" /></div>
<bvc:WebPageMessage ID="msg" runat="server" />
<h1><asp:Label ID="TitleLabel" runat="server" Text="Affiliate Sign Up" /></h1>
<asp:Panel ID="pnlAffiliate" runat="server">
<asp:Panel ID="pnlSignup" runat="server">
<table>
<tr><td>Display Name</td><td><asp:TextBox ID="DisplayNameField" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valEmail" runat="server" ControlToValidate="DisplayNameField" ErrorMessage="Please enter a display name" Display="Dynamic" /></td></tr>
<tr><td>Web Site</td><td><asp:TextBox ID="WebSiteURLField" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valWebSite" runat="server" ControlToValidate="WebSiteURLField" ErrorMessage="Please enter your web site address" Display="Dynamic" /></td></tr>
<tr><td>Tax ID</td><td><asp:TextBox ID="TaxIDField" runat="server" Columns="20" /></td></tr>
<tr><td>Driver's License Number</td><td><asp:TextBox ID="DriversLicenseNumberField" runat="server" Columns="20" /></td></tr>
</table>
<uc:AddressControl ID="AddressControl1" runat="server" />
<div><asp:CheckBox ID="chkAgree" runat="server" Text="I agree to the Terms and Conditions of the affiliate program" /></div>
<div><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Submit" /></div>
</asp:Panel>
<asp:Panel ID="pnlComplete" runat="server" Visible="false">
<p>Thank you for joining the affiliate program.</p>
<asp:Label ID="lblAffiliateLink" runat="server" />
</asp:Panel>
</asp:Panel>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
