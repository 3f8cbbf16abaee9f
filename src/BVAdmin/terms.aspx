<%@ Page AutoEventWireup="false" Inherits="configuration_terms" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Terms and Conditions</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inName" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server" />
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Terms and Conditions</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:TextBox ID="inEditID" runat="server" Visible="false" />
<p><asp:CheckBox ID="chkRequireAgree" runat="server" Text="Shoppers must agree to the terms at checkout" /></p>
<table>
<tr><td align="right">Heading:</td><td><asp:TextBox ID="inName" runat="server" Columns="50" /></td></tr>
<tr><td align="right" valign="top">Terms:</td><td><asp:TextBox ID="DescriptionField" runat="server" TextMode="MultiLine" Rows="15" Columns="70" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
