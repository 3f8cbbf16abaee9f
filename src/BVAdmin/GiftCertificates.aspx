<%@ Page AutoEventWireup="false" Inherits="Reports_GiftCertificates" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminReportsMenu" Src="AdminReportsMenu.ascx" %>
<html>
<head runat="server"><title>Gift Certificates Report</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<mb:FirstFocus ID="FirstFocus1" runat="server" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server" />
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="5" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminReportsMenu ID="AdminReportsMenu1" runat="server" /></td>
<td valign="top">
<h1>Gift Certificates</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Label ID="lblResponse" runat="server" />
<asp:ObjectDataSource ID="CertificatesSource" runat="server" TypeName="TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates" SelectMethod="FindAll" />
<asp:DataGrid ID="dgList" runat="server" DataSourceID="CertificatesSource" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="CertificateID" HeaderText="Certificate" />
<asp:HyperLinkColumn DataTextField="OrderNumber" HeaderText="Order" DataNavigateUrlField="OrderID" DataNavigateUrlFormatString="orders_details.aspx?id={0}" />
<asp:BoundColumn DataField="Amount" HeaderText="Amount" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="AmountUsed" HeaderText="Used" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="AmountRemaining" HeaderText="Remaining" DataFormatString="{0:c}" />
</Columns>
</asp:DataGrid>
</td></tr></table>
</form>
</body>
</html>
