<%@ Page AutoEventWireup="false" Inherits="track" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<html>
<head runat="server"><title></title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
<bvc:CSSTag ID="CSSTag1" runat="server" />
</head>
<body>
<form id="form1" runat="server">
<uc:Header ID="Header1" runat="server" />
<table width="100%"><tr>
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /></td>
<td valign="top" width="100%">
<bvc:WebPageMessage ID="msg" runat="server" />
<h1>Shipment Tracking</h1>
<asp:Table ID="tblUPS" runat="server">
<asp:TableRow><asp:TableCell>Tracking Number</asp:TableCell><asp:TableCell><asp:Label ID="lblUPSTrackingNumber" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell VerticalAlign="Top">Status</asp:TableCell><asp:TableCell><asp:Label ID="lblUPSStatus" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell VerticalAlign="Top">Packages</asp:TableCell><asp:TableCell><asp:Label ID="lblUPSPackages" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell VerticalAlign="Top">Details</asp:TableCell><asp:TableCell><asp:Label ID="lblUPSDetails" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell VerticalAlign="Top">Ship To</asp:TableCell><asp:TableCell><asp:Label ID="lblUPSShipTo" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell ColumnSpan="2">
<asp:Table ID="tblUPSActivity" runat="server">
<asp:TableHeaderRow><asp:TableHeaderCell>Date</asp:TableHeaderCell><asp:TableHeaderCell>Time</asp:TableHeaderCell><asp:TableHeaderCell>Location</asp:TableHeaderCell><asp:TableHeaderCell>Status</asp:TableHeaderCell></asp:TableHeaderRow>
</asp:Table>
</asp:TableCell></asp:TableRow>
</asp:Table>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
