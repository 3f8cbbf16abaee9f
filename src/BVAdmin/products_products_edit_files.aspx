<%@ Page AutoEventWireup="false" Inherits="products_products_edit_files" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminProductTabs" Src="AdminProductTabs.ascx" %>
<html>
<head runat="server"><title>Product Files</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="1" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminProductTabs ID="producttabs" runat="server" /></td>
<td valign="top">
<h1>File Downloads: <asp:Label ID="lblProductName" runat="server" /></h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:DataGrid ID="dgFiles" runat="server" AutoGenerateColumns="false" DataKeyField="ID" CellPadding="3">
<Columns>
<asp:BoundColumn DataField="FileName" HeaderText="File" />
<asp:BoundColumn DataField="AvailableMinutes" HeaderText="Available For" />
<asp:BoundColumn DataField="MaxDownloads" HeaderText="Max Downloads" />
<asp:BoundColumn DataField="Title" HeaderText="Title" />
<asp:ButtonColumn CommandName="Edit" Text="Download" ButtonType="LinkButton" />
<asp:TemplateColumn>
<ItemTemplate><mb:ConfirmedImageButton ID="DeleteButton" runat="server" CommandName="Delete" AlternateText="Delete File" Message="Delete this file?" /></ItemTemplate>
</asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<h2>Add a File</h2>
<table>
<tr><td align="right"><asp:RadioButton ID="rbUpload" runat="server" GroupName="FileSource" Text="Upload a file:" Checked="true" /></td>
<td><mb:FileUpload ID="FileUpload1" runat="server" /></td></tr>
<tr><td align="right"><asp:RadioButton ID="rbLocal" runat="server" GroupName="FileSource" Text="File already in the files folder:" /></td>
<td><asp:TextBox ID="ExistingFile" runat="server" Columns="40" /></td></tr>
<tr><td align="right">Title:</td><td><asp:TextBox ID="TitleField" runat="server" Columns="40" /></td></tr>
<tr><td align="right">Available For:</td><td><asp:DropDownList ID="AvailableMinutes" runat="server">
<asp:ListItem Value="0">Unlimited</asp:ListItem>
<asp:ListItem Value="15">15 Minutes</asp:ListItem>
<asp:ListItem Value="30">30 Minutes</asp:ListItem>
<asp:ListItem Value="60">60 Minutes</asp:ListItem>
<asp:ListItem Value="1440">1 Day</asp:ListItem>
<asp:ListItem Value="10080">1 Week</asp:ListItem>
<asp:ListItem Value="43200">30 days</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td align="right">Max Downloads:</td><td><asp:TextBox ID="MaxDownloads" runat="server" Columns="5" /></td></tr>
<tr><td>&nbsp;</td><td><asp:ImageButton ID="AddFileButton" runat="server" AlternateText="Add File" /></td></tr>
</table>
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="TitleField" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="ExistingFile" Button="AddFileButton" />
<mb:DefaultButtonSetting Parent="TitleField" Button="AddFileButton" />
<mb:DefaultButtonSetting Parent="MaxDownloads" Button="AddFileButton" />
</mb:DefaultButtons>
</td></tr></table>
</form>
</body>
</html>
