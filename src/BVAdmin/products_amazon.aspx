<%@ Page AutoEventWireup="false" Inherits="products_amazon" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<html>
<head runat="server"><title>Amazon Import</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<h1>Amazon Import</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<table>
<tr><td>Search By</td>
<td><asp:DropDownList ID="lstSearchType" runat="server" AutoPostBack="true">
<asp:ListItem Value="7" Text="Keyword" />
<asp:ListItem Value="0" Text="Actor/Actress" />
<asp:ListItem Value="1" Text="Artist" />
<asp:ListItem Value="2" Text="ASIN/ISBN" />
<asp:ListItem Value="3" Text="Author" />
<asp:ListItem Value="4" Text="All Product Lines" />
<asp:ListItem Value="5" Text="Browse Node" />
<asp:ListItem Value="6" Text="Director" />
<asp:ListItem Value="8" Text="Manufacturer" />
<asp:ListItem Value="9" Text="Similar Items" />
<asp:ListItem Value="10" Text="UPC" />
</asp:DropDownList></td></tr>
<tr><td><asp:Label ID="lblKeyword" runat="server" Text="Keyword" /></td>
<td><asp:TextBox ID="KeywordField" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblProductLine" runat="server" Text="Product Line" /></td>
<td><asp:DropDownList ID="lstProductLine" runat="server" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="btnSearch" runat="server" AlternateText="Search" /></td></tr>
</table>
<p><asp:ImageButton ID="btnLast" runat="server" AlternateText="Previous Page" />
<asp:Label ID="lblResults" runat="server" />
<asp:ImageButton ID="btnNext" runat="server" AlternateText="Next Page" /></p>
<asp:DataGrid ID="dgResults" runat="server" AutoGenerateColumns="false" DataKeyField="Asin" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Image"><ItemTemplate><asp:Image ID="imgSmall" runat="server" ImageUrl='<%# Eval("ImageURLSmall") %>' AlternateText='<%# Eval("ProductName") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="Asin" HeaderText="ASIN" />
<asp:BoundColumn DataField="ProductName" HeaderText="Name" />
<asp:BoundColumn DataField="Manufacturer" HeaderText="Manufacturer" />
<asp:BoundColumn DataField="ListPrice" HeaderText="List Price" DataFormatString="{0:c}" />
<asp:BoundColumn DataField="OurPrice" HeaderText="Amazon Price" DataFormatString="{0:c}" />
<asp:ButtonColumn CommandName="Edit" Text="Import" ButtonType="PushButton" />
</Columns>
</asp:DataGrid>
</form>
</body>
</html>
