<%@ Page AutoEventWireup="false" Inherits="content_Homepage_EditBlock" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Edit Block</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Block</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Block Type:</td><td><asp:Label ID="lblBlockType" runat="server" /></td></tr>
<tr id="trColumns" runat="server"><td>Items Per Row:</td><td><asp:TextBox ID="ColumnsField" runat="server" Columns="4" /></td></tr>
<tr id="trMailingList" runat="server"><td>Mailing List:</td><td><bvc:SelectDropDownList ID="lstMailingList" runat="server" /></td></tr>
</table>
<asp:Panel ID="pnlItems" runat="server">
<h2>Items</h2>
<asp:DataGrid ID="dgItems" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="ItemContent" HeaderText="Item" />
<asp:ButtonColumn CommandName="Edit" Text="Edit" />
<asp:ButtonColumn CommandName="MoveUp" Text="Move Up" />
<asp:ButtonColumn CommandName="MoveDown" Text="Move Down" />
<asp:ButtonColumn CommandName="Delete" Text="Delete" />
</Columns>
</asp:DataGrid>
<p><asp:ImageButton ID="btnAddItem" runat="server" AlternateText="Add New Item" /></p>
</asp:Panel>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
