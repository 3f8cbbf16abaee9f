<%@ Page AutoEventWireup="false" Inherits="bugReport" %>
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
<h1>Bug Report</h1>
<asp:Panel ID="pnlForm" runat="server">
<table>
<tr><td>Type:</td><td><asp:DropDownList ID="bugType" runat="server" /></td></tr>
<tr><td>Page:</td><td><asp:TextBox ID="location" runat="server" Columns="50" /></td></tr>
<tr><td>Description:</td><td><asp:TextBox ID="description" runat="server" TextMode="MultiLine" Columns="50" Rows="6" /></td></tr>
<tr><td>Your Email:</td><td><asp:TextBox ID="email" runat="server" Columns="50" /></td></tr>
<tr><td></td><td><asp:ImageButton ID="send" runat="server" AlternateText="Send Report" /></td></tr>
</table>
<mb:DefaultButtons ID="DefaultButtons1" runat="server"><mb:DefaultButtonSetting Parent="email" Button="send" /></mb:DefaultButtons>
</asp:Panel>
<asp:Panel ID="pnlDone" runat="server" Visible="False">
<p>Thank you for your report.</p>
</asp:Panel>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
