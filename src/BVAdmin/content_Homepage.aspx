<%@ Page AutoEventWireup="false" Inherits="Content_Homepage" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Home Page Content</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Home Page Content</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table width="100%"><tr>
<td valign="top" width="33%">
<h2>Column 1</h2>
<asp:DataGrid ID="dgCol1" runat="server" AutoGenerateColumns="false" DataKeyField="ID" ShowHeader="false" CellPadding="3" Width="100%">
<Columns>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Wrap="false"><ItemTemplate>
<asp:ImageButton ID="btnUp" runat="server" CommandName="Update" AlternateText="Move Up" />
<asp:ImageButton ID="btnDown" runat="server" CommandName="Cancel" AlternateText="Move Down" /><br />
<asp:ImageButton ID="btnEdit" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="btnDelete" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this block?" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Width="100%"></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:DropDownList ID="lstCol1" runat="server">
<asp:ListItem Value="1" Text="HTML Rotator" />
<asp:ListItem Value="2" Text="Category Grid" />
<asp:ListItem Value="3" Text="Mailing List Signup" />
<asp:ListItem Value="4" Text="Product Grid" />
<asp:ListItem Value="5" Text="Category Rotator" />
<asp:ListItem Value="6" Text="Product Rotator" />
<asp:ListItem Value="7" Text="Search Box" />
<asp:ListItem Value="8" Text="Category List" />
<asp:ListItem Value="9" Text="Category List (current category)" />
</asp:DropDownList>
<asp:ImageButton ID="btnNew1" runat="server" AlternateText="Add Block" /></p>
</td>
<td valign="top" width="33%">
<h2>Column 2</h2>
<asp:DataGrid ID="dgCol2" runat="server" AutoGenerateColumns="false" DataKeyField="ID" ShowHeader="false" CellPadding="3" Width="100%">
<Columns>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Wrap="false"><ItemTemplate>
<asp:ImageButton ID="btnUp" runat="server" CommandName="Update" AlternateText="Move Up" />
<asp:ImageButton ID="btnDown" runat="server" CommandName="Cancel" AlternateText="Move Down" /><br />
<asp:ImageButton ID="btnEdit" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="btnDelete" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this block?" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Width="100%"></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:DropDownList ID="lstCol2" runat="server">
<asp:ListItem Value="1" Text="HTML Rotator" />
<asp:ListItem Value="2" Text="Category Grid" />
<asp:ListItem Value="3" Text="Mailing List Signup" />
<asp:ListItem Value="4" Text="Product Grid" />
<asp:ListItem Value="5" Text="Category Rotator" />
<asp:ListItem Value="6" Text="Product Rotator" />
<asp:ListItem Value="7" Text="Search Box" />
<asp:ListItem Value="8" Text="Category List" />
<asp:ListItem Value="9" Text="Category List (current category)" />
</asp:DropDownList>
<asp:ImageButton ID="btnNew2" runat="server" AlternateText="Add Block" /></p>
</td>
<td valign="top" width="33%">
<h2>Column 3</h2>
<asp:DataGrid ID="dgCol3" runat="server" AutoGenerateColumns="false" DataKeyField="ID" ShowHeader="false" CellPadding="3" Width="100%">
<Columns>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Wrap="false"><ItemTemplate>
<asp:ImageButton ID="btnUp" runat="server" CommandName="Update" AlternateText="Move Up" />
<asp:ImageButton ID="btnDown" runat="server" CommandName="Cancel" AlternateText="Move Down" /><br />
<asp:ImageButton ID="btnEdit" runat="server" CommandName="Edit" AlternateText="Edit" />
<mb:ConfirmedImageButton ID="btnDelete" runat="server" CommandName="Delete" AlternateText="Delete" Message="Delete this block?" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn ItemStyle-VerticalAlign="Top" ItemStyle-Width="100%"></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:DropDownList ID="lstCol3" runat="server">
<asp:ListItem Value="1" Text="HTML Rotator" />
<asp:ListItem Value="2" Text="Category Grid" />
<asp:ListItem Value="3" Text="Mailing List Signup" />
<asp:ListItem Value="4" Text="Product Grid" />
<asp:ListItem Value="5" Text="Category Rotator" />
<asp:ListItem Value="6" Text="Product Rotator" />
<asp:ListItem Value="7" Text="Search Box" />
<asp:ListItem Value="8" Text="Category List" />
<asp:ListItem Value="9" Text="Category List (current category)" />
</asp:DropDownList>
<asp:ImageButton ID="btnNew3" runat="server" AlternateText="Add Block" /></p>
</td>
</tr></table>
</td></tr></table>
</form>
</body>
</html>
