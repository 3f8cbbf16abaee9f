<%@ Page AutoEventWireup="false" Inherits="category1" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<%@ Register TagPrefix="uc" TagName="ContentColumn" Src="ContentColumn.ascx" %>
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
<td valign="top" class="SideColumn"><uc:SearchBox ID="SearchBox1" runat="server" /><uc:LoginStatusControl ID="LoginStatusControl1" runat="server" /><uc:MiniCartTotal ID="MiniCartTotal1" runat="server" /><uc:CategoryList ID="CategoryList1" runat="server" /><uc:ContentColumn ID="ContentColumn4" runat="server" ColumnNumber="4" /></td>
<td valign="top" width="100%">
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Image ID="imgBanner" runat="server" AlternateText="" />
<h1><asp:Label ID="lblCategoryName" runat="server" /></h1>
<asp:Label ID="CategoryDescription" runat="server" />
<asp:PlaceHolder ID="SubCategoryPlaceHolder" runat="server" />
<div><asp:Label ID="lblRecordsFound" runat="server" />
<asp:Label ID="lblSorter" runat="server" Text="Sort By:" />
<bvc:SelectDropDownList ID="lstSort" runat="server" AutoPostBack="True">
<asp:ListItem Value="1" Text="Default" />
<asp:ListItem Value="2" Text="Name" />
<asp:ListItem Value="3" Text="Price: Low to High" />
<asp:ListItem Value="4" Text="Price: High to Low" />
</bvc:SelectDropDownList></div>
<div><asp:Label ID="lblPager" runat="server" /></div>
<asp:PlaceHolder ID="ProductPlaceholder" runat="server" />
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
