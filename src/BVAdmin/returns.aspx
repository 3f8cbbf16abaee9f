<%@ Page AutoEventWireup="false" Inherits="content_returns" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Return Policy</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Return Policy</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<p>Text above the return form:<br />
<asp:TextBox ID="ReturnFormIntroField" runat="server" TextMode="MultiLine" Rows="6" Columns="70" /></p>
<p>Return policy:<br />
<asp:TextBox ID="ReturnFormPolicyField" runat="server" TextMode="MultiLine" Rows="10" Columns="70" /></p>
<p>Text shown once a return form is sent:<br />
<asp:TextBox ID="ReturnFormCompleteField" runat="server" TextMode="MultiLine" Rows="6" Columns="70" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
