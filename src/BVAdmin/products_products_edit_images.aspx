<%@ Page AutoEventWireup="false" Inherits="products_products_edit_images" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Images</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>Images: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Panel ID="pnlMain" runat="server">
<h2>Small Image</h2>
<table>
<tr><td valign="top"><asp:Image ID="imgPreviewSmall" runat="server" AlternateText="Small Image" /></td>
<td valign="top"><asp:TextBox ID="ImageFileSmallField" runat="server" Columns="50" />
<asp:ImageButton ID="btnSelectSmall" runat="server" AlternateText="Select Small Image" /><br />
<asp:Label ID="lblInfoSmall" runat="server" /></td></tr>
</table>
<h2>Medium Image</h2>
<table>
<tr><td valign="top"><asp:Image ID="imgPreviewMedium" runat="server" AlternateText="Medium Image" /></td>
<td valign="top"><asp:TextBox ID="ImageFileMediumField" runat="server" Columns="50" />
<asp:ImageButton ID="btnSelectMedium" runat="server" AlternateText="Select Medium Image" /><br />
<asp:Label ID="lblInfoMedium" runat="server" /></td></tr>
</table>
<p><asp:ImageButton ID="btnSaveChanges" runat="server" AlternateText="Save Changes" /></p>
</asp:Panel>
<asp:Panel ID="pnlAmazon" runat="server" Visible="false">
<h2>Amazon Images</h2>
<asp:Image ID="imgAmazonSmall" runat="server" AlternateText="Small Image" />
<asp:Image ID="imgAmazonMedium" runat="server" AlternateText="Medium Image" />
<asp:Image ID="imgAmazonLarge" runat="server" AlternateText="Large Image" />
</asp:Panel>
<h2>Additional Images</h2>
<asp:DataGrid ID="dgImages" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:TemplateColumn HeaderText="Image">
<ItemTemplate><asp:Image ID="imgAdditional" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Size">
<ItemTemplate><asp:Label ID="lblAdditional" runat="server" /></ItemTemplate>
</asp:TemplateColumn>
<asp:BoundColumn DataField="FileName" HeaderText="File" />
<asp:TemplateColumn>
<ItemTemplate><asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Select Image" />
<mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete Image" Message="Delete this image?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<p><asp:Button ID="btnAddAdditionalImage" runat="server" Text="Add Additional Image" /></p>
</td></tr></table>
</form>
</body>
</html>
