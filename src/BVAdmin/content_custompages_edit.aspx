<%@ Page AutoEventWireup="false" Inherits="content_custompages_edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminContentMenu" Src="AdminContentMenu.ascx" %>
<html>
<head runat="server"><title>Edit Custom Page</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server" enctype="multipart/form-data">
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inName" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server" />
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="2" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminContentMenu ID="AdminContentMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit Custom Page</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:TextBox ID="inEditID" runat="server" Visible="false" />
<table>
<tr><td align="right">Page Name:</td><td><asp:TextBox ID="inName" runat="server" Columns="50" /></td></tr>
<tr><td align="right">Menu Name:</td><td><asp:TextBox ID="inMenuName" runat="server" Columns="50" /></td></tr>
<tr><td></td><td><asp:CheckBox ID="chkShowInBottomMenu" runat="server" Text="Show in the bottom menu" /></td></tr>
<tr><td align="right" valign="top">Content:</td><td><asp:TextBox ID="DescriptionField" runat="server" TextMode="MultiLine" Rows="15" Columns="70" /></td></tr>
<tr><td align="right" valign="top">Menu Image:</td><td><asp:Image ID="MenuButton" runat="server" AlternateText="Menu Image" /><asp:Literal ID="ButtonAnim" runat="server" />
<br /><asp:ImageButton ID="RemoveButton" runat="server" AlternateText="Remove Image" CausesValidation="false" />
<br /><input type="file" id="inImageURL" runat="server" />
<asp:ImageButton ID="btnUpload" runat="server" AlternateText="Upload Image" CausesValidation="false" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="btnSave" runat="server" AlternateText="Save Changes" /></p>
</td></tr></table>
</form>
</body>
</html>
