<%@ Page AutoEventWireup="false" Inherits="configuration_privacy" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Privacy Policy</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Privacy Policy</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:TextBox ID="inMaxSort" runat="server" Visible="false" />
<asp:DataGrid ID="dgPolicy" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="Name" HeaderText="Section" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="UpButton" runat="server" CommandName="Update" AlternateText="Move Up" />
<asp:ImageButton ID="DownButton" runat="server" CommandName="Cancel" AlternateText="Move Down" />
<asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this section?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnAddNewPolicy" runat="server" AlternateText="Add New Section" /></p>
</td></tr></table>
</form>
</body>
</html>
