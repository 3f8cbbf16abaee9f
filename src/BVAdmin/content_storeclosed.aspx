<%@ Page AutoEventWireup="false" Inherits="configuration_storeclosed" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Store Closed</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Store Open/Closed</h1>
<bvc:WebPageMessage ID="msgStatus" runat="server" />
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:CheckBox ID="chkStoreClosed" runat="server" Text="Close the store" /></p>
<p>Message shown while the store is closed:<br />
<asp:TextBox ID="DescriptionField" runat="server" TextMode="MultiLine" Rows="6" Columns="60" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
