<%@ Page AutoEventWireup="false" Inherits="configuration_appsettings" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Application Settings</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1><asp:Label ID="lblTitle" runat="server" Text="Application Settings" /></h1>
<h2>Web Farm</h2>
<p><asp:CheckBox ID="chkWebFarmUseAppSettingsServices" runat="server" Text="Use the application settings services of the web farm" /></p>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
<h2>Settings</h2>
<p><asp:ImageButton ID="ImageButton1" runat="server" AlternateText="Reload Settings" /></p>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="false" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="settingName" HeaderText="Name" />
<asp:BoundColumn DataField="settingValue" HeaderText="Stored Value" />
<asp:BoundColumn DataField="liveValue" HeaderText="Live Value" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
