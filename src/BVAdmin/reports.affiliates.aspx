<%@ Page AutoEventWireup="false" Inherits="reports_affiliates" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Affiliate Report</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<script type="text/javascript">
function toggle(id) {
    var d = document.getElementById(id);
    var c = document.getElementById(id + 'Carrot');
    if (d.style.display == 'none') { d.style.display = ''; if (c) c.src = '../images/CarrotOpen.gif'; }
    else { d.style.display = 'none'; if (c) c.src = '../images/CarrotClosed.gif'; }
}
</script>
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Affiliate Report</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<p><asp:DropDownList ID="lstAffiliates" runat="server" />
<asp:ImageButton ID="btnLast" runat="server" AlternateText="Previous Month" />
<bvc:SelectDropDownList ID="lstMonth" runat="server" />
<bvc:SelectDropDownList ID="lstYear" runat="server" />
<asp:ImageButton ID="btnNext" runat="server" AlternateText="Next Month" />
<asp:ImageButton ID="btnShow" runat="server" AlternateText="Show Report" /></p>
<asp:Label ID="lblFirst" runat="server" Text="Choose an affiliate and a month, then show the report." />
<asp:DataGrid ID="dgMain" runat="server" AutoGenerateColumns="false" DataKeyField="id" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Affiliate"><ItemTemplate><asp:Label ID="affiliateName" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Referrals"><ItemTemplate><asp:Label ID="referrals" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Orders"><ItemTemplate><asp:Label ID="sales" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Conversion"><ItemTemplate><asp:Label ID="conversion" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Commission"><ItemTemplate><asp:Label ID="commission" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Details"><ItemTemplate><asp:Literal ID="openDiv" runat="server" />
<asp:DataGrid ID="dgDetails" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="2">
<Columns>
<asp:HyperLinkColumn DataTextField="OrderNumber" HeaderText="Order" DataNavigateUrlField="ID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:BoundColumn DataField="TimeOfOrder" HeaderText="Date" />
<asp:BoundColumn DataField="UserName" HeaderText="Customer" />
<asp:BoundColumn DataField="SubTotal" HeaderText="Sub Total" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="GrandTotal" HeaderText="Total" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
<asp:Literal ID="closeDiv" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
