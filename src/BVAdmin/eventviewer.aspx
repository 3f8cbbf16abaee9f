<%@ Page AutoEventWireup="false" Inherits="configuration_eventviewer" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="SettingsMenu" Src="SettingsMenu.ascx" %>
<html>
<head runat="server"><title>Event Log</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="6" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:SettingsMenu ID="SettingsMenu1" runat="server" /></td>
<td valign="top">
<h1>Event Log</h1>
<p><mb:ConfirmedImageButton ID="ClearEventsButton" runat="server" AlternateText="Clear All Events" Message="Clear every event from the log?" /></p>
<asp:DataGrid ID="dgEvents" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" PageSize="25" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="EventTime" HeaderText="Time" />
<asp:BoundColumn DataField="Source" HeaderText="Source" />
<asp:BoundColumn DataField="Message" HeaderText="Message" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" ButtonType="LinkButton" />
</Columns>
<PagerStyle Mode="NumericPages" />
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
