<%@ Page AutoEventWireup="false" Inherits="reports_sales" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Sales Report</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Sales</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:ImageButton ID="btnLast" runat="server" AlternateText="Previous Month" />
<asp:DropDownList ID="lstMonth" runat="server" />
<asp:DropDownList ID="lstYear" runat="server" />
<asp:ImageButton ID="btnNext" runat="server" AlternateText="Next Month" />
<asp:ImageButton ID="btnShow" runat="server" AlternateText="Show Report" /></p>
<p><asp:Label ID="lblResponse" runat="server" /></p>
<asp:DataGrid ID="dgList" runat="server" AutoGenerateColumns="false" DataKeyField="Day" ShowFooter="true" CellPadding="3">
<Columns>
<asp:ButtonColumn DataTextField="Day" DataTextFormatString="{0:d}" HeaderText="Day" CommandName="Edit" FooterText="Totals" />
<asp:BoundColumn DataField="OrderCount" HeaderText="Orders" />
<asp:BoundColumn DataField="SubTotal" HeaderText="Sub Total" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="ShipTotal" HeaderText="Shipping" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="HandlingTotal" HeaderText="Handling" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="TaxTotal" HeaderText="Tax" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="OrderTotal" HeaderText="Total" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
<p><asp:Image ID="imgGraph" runat="server" AlternateText="Sales Graph" /></p>
</td></tr></table>
</form>
</body>
</html>
