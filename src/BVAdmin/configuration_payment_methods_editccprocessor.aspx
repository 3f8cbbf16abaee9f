<%@ Page AutoEventWireup="false" Inherits="configuration_payment_methods_editccprocessor" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Edit Credit Card Processor</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Credit Card Processor</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Name</td><td><asp:Label ID="lblName" runat="server" /></td></tr>
<tr><td>Author</td><td><asp:Label ID="lblAuthor" runat="server" /></td></tr>
<tr><td valign="top">Version</td><td><asp:Label ID="lblVersion" runat="server" /></td></tr>
</table>
<asp:PlaceHolder ID="EditorPlaceHolder" runat="server" />
</td></tr></table>
</form>
</body>
</html>
