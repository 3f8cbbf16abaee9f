<%@ Page AutoEventWireup="false" Inherits="Users_Vendors_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControl" Src="../AddressControl.ascx" %>
<html>
<head runat="server"><title>Edit Vendor</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Vendor</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<table>
<tr><td>Display Name</td><td><asp:TextBox ID="CompanyName" runat="server" Columns="40" /></td></tr>
<tr><td>Email</td><td><asp:TextBox ID="EmailAddress" runat="server" Columns="40" /></td></tr>
</table>
<uc:AddressControl ID="AddressControl1" runat="server" />
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnCreateAccount" runat="server" AlternateText="Save Changes" /></p>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="CompanyName" />
</td></tr></table>
</form>
</body>
</html>
