<%@ Page AutoEventWireup="false" Inherits="configuration_contact" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControl" Src="../AddressControl.ascx" %>
<html>
<head runat="server"><title>Contact Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Contact Settings</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<table>
<tr><td>Site name</td><td><asp:TextBox ID="SiteName" runat="server" Columns="40" /></td></tr>
<tr><td>Copyright</td><td><asp:TextBox ID="Copyright" runat="server" Columns="40" /></td></tr>
<tr><td>Contact e-mail</td><td><asp:TextBox ID="ContactEmail" runat="server" Columns="40" /></td></tr>
</table>
<h2>Address</h2>
<uc:AddressControl ID="AddressControl1" runat="server" />
<h2>Other Contact Information</h2>
<p><asp:TextBox ID="OtherContactInfo" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" OnClick="btnCancel_OnClick" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" OnClick="btnSave_OnClick" /></p>
</td></tr></table>
</form>
</body>
</html>
