<%@ Page AutoEventWireup="false" Inherits="configuration_messages_orderupdate" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Order Update E-mail</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Order Update E-mail</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<table>
<tr><td>Format</td><td><asp:RadioButtonList ID="FormatField" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="False">Plain Text</asp:ListItem>
<asp:ListItem Value="True">HTML</asp:ListItem>
</asp:RadioButtonList></td></tr>
<tr><td>From</td><td><asp:TextBox ID="FromField" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valPasswordEmail" runat="server" ControlToValidate="FromField" ErrorMessage="A from address is required." Text="*" /></td></tr>
<tr><td>Subject</td><td><asp:TextBox ID="SubjectField" runat="server" Columns="60" />
<asp:RequiredFieldValidator ID="valPasswordSubject" runat="server" ControlToValidate="SubjectField" ErrorMessage="A subject is required." Text="*" /></td></tr>
<tr><td valign="top">Message</td><td><asp:TextBox ID="BodyField" runat="server" TextMode="MultiLine" Columns="70" Rows="12" />
<asp:RequiredFieldValidator ID="valPasswordMessage" runat="server" ControlToValidate="BodyField" ErrorMessage="A message is required." Text="*" /></td></tr>
<tr><td valign="top">Each item</td><td><asp:TextBox ID="ItemField" runat="server" TextMode="MultiLine" Columns="70" Rows="4" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator1" runat="server" ControlToValidate="ItemField" ErrorMessage="An item section is required." Text="*" /></td></tr>
<tr><td valign="top">Downloads</td><td><asp:TextBox ID="DownloadField" runat="server" TextMode="MultiLine" Columns="70" Rows="4" />
<asp:RequiredFieldValidator ID="Requiredfieldvalidator2" runat="server" ControlToValidate="DownloadField" ErrorMessage="A download section is required." Text="*" /></td></tr>
</table>
<p>Tags: [[firstname]], [[lastname]], [[ordernumber]], [[orderdate]], [[orderstatus]], [[grandtotal]], [[sitename]], [[homepage]], [[items]], [[downloads]]; in each item: [[sku]], [[name]], [[description]], [[qty]], [[qtyshipped]], [[price]], [[linetotal]]; in downloads: [[downloadlink]].</p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" OnClick="btnCancel_OnClick" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" OnClick="btnSave_OnClick" /></p>
</td></tr></table>
</form>
</body>
</html>
