<%@ Page AutoEventWireup="false" Inherits="reports_customers" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Top Customers</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Top Customers</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnToday" runat="server" AlternateText="Today" />
<asp:ImageButton ID="btnThisMonth" runat="server" AlternateText="This Month" />
<asp:ImageButton ID="btnThisYear" runat="server" AlternateText="This Year" /></p>
<p>From <bvc:DropdownDate ID="startDate" runat="server" /> to <bvc:DropdownDate ID="endDate" runat="server" />
<asp:ImageButton ID="btnShow" runat="server" AlternateText="Show Report" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="UserID" AllowPaging="true" PageSize="20" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="UserName" HeaderText="Customer" />
<asp:BoundColumn DataField="Total" HeaderText="Total" DataFormatString="{0:c}" />
<asp:TemplateColumn><ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Edit" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
