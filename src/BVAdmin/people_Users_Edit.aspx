<%@ Page AutoEventWireup="false" Inherits="Users_Edit" %>
<%@ Register TagPrefix="uc" TagName="AdminTabs" Src="AdminTabs.ascx" %>
<%@ Register TagPrefix="uc" TagName="AdminPeopleMenu" Src="AdminPeopleMenu.ascx" %>
<html>
<head runat="server"><title>Edit User</title>
<bvc:MetaTag ID="MetaKeywordsControl" runat="server" Name="keywords" />
<bvc:MetaTag ID="MetaDescriptionControl" runat="server" Name="description" />
</head>
<body>
<form id="form1" runat="server">
<uc:AdminTabs ID="AdminTabs1" runat="server" ActiveTab="3" />
<table width="100%"><tr>
<td valign="top" width="180"><uc:AdminPeopleMenu ID="AdminPeopleMenu1" runat="server" /></td>
<td valign="top">
<h1>Edit User</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="valSummary" runat="server" />
<mb:FirstFocus ID="FirstFocus1" runat="server" ControlToFocus="inUsername" />
<mb:DefaultButtons ID="DefaultButtons1" runat="server">
<mb:DefaultButtonSetting Parent="inUsername" Button="SaveChangesButton" />
<mb:DefaultButtonSetting Parent="inFirstName" Button="SaveChangesButton" />
<mb:DefaultButtonSetting Parent="inLastName" Button="SaveChangesButton" />
<mb:DefaultButtonSetting Parent="NewPassword" Button="ResetPassword" />
</mb:DefaultButtons>
<h2>User Properties</h2>
<table>
<tr><td>Username (email)</td><td><asp:TextBox ID="inUsername" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="val2Username" runat="server" ControlToValidate="inUsername" ErrorMessage="Please enter a username" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="valUsername" runat="server" ControlToValidate="inUsername" ValidationExpression="[^@\s]+@[^@\s]+\.[^@\s]+" ErrorMessage="The username must be an email address" Display="Dynamic">*</asp:RegularExpressionValidator></td></tr>
<tr><td>First Name</td><td><asp:TextBox ID="inFirstName" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valFirstName" runat="server" ControlToValidate="inFirstName" ErrorMessage="Please enter a first name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Last Name</td><td><asp:TextBox ID="inLastName" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="inLastName" ErrorMessage="Please enter a last name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Tax Exempt</td><td><asp:CheckBox ID="chkTaxExempt" runat="server" Text="Tax exempt" /></td></tr>
<tr><td>Pricing Level</td><td><bvc:SelectDropDownList ID="lstPricingLevel" runat="server">
<asp:ListItem Value="0">None</asp:ListItem>
<asp:ListItem Value="1">Level 1</asp:ListItem>
<asp:ListItem Value="2">Level 2</asp:ListItem>
<asp:ListItem Value="3">Level 3</asp:ListItem>
<asp:ListItem Value="4">Level 4</asp:ListItem>
<asp:ListItem Value="5">Level 5</asp:ListItem>
<asp:ListItem Value="6">Level 6</asp:ListItem>
<asp:ListItem Value="7">Level 7</asp:ListItem>
<asp:ListItem Value="8">Level 8</asp:ListItem>
<asp:ListItem Value="9">Level 9</asp:ListItem>
<asp:ListItem Value="10">Level 10</asp:ListItem>
</bvc:SelectDropDownList>
<asp:ImageButton ID="btnEditPricingLevels" runat="server" AlternateText="Edit Pricing Levels" /></td></tr>
</table>
<p><asp:ImageButton ID="btnCancel" runat="server" AlternateText="Cancel" CausesValidation="false" />
<asp:ImageButton ID="SaveChangesButton" runat="server" AlternateText="Save Changes" /></p>
<h2>Password</h2>
<p><asp:Label ID="NewPasswordLabel" runat="server" AssociatedControlID="NewPassword" Text="New Password" />
<asp:TextBox ID="NewPassword" runat="server" Columns="20" />
<asp:ImageButton ID="ResetPassword" runat="server" AlternateText="Reset Password" CausesValidation="false" /></p>
<h2>Groups</h2>
<table>
<tr><td valign="top">Member of<br /><asp:ListBox ID="MemberList" runat="server" Rows="8" SelectionMode="Multiple" /></td>
<td valign="middle"><asp:ImageButton ID="AddButton" runat="server" AlternateText="Add To Groups" CausesValidation="false" /><br />
<asp:ImageButton ID="RemoveButton" runat="server" AlternateText="Remove From Groups" CausesValidation="false" /></td>
<td valign="top">Not a member of<br /><asp:ListBox ID="NonMemberList" runat="server" Rows="8" SelectionMode="Multiple" /></td></tr>
</table>
<h2>Address Book</h2>
<asp:DataList ID="AddressList" runat="server">
<ItemTemplate><asp:Label ID="AddressDisplay" runat="server" /><br />
<asp:ImageButton ID="btnEditAddress" runat="server" CommandName="Edit" AlternateText="Edit Address" />
<mb:ConfirmedImageButton ID="btnDeleteAddress" runat="server" CommandName="Delete" AlternateText="Delete Address" Message="Delete this address?" /><hr /></ItemTemplate>
</asp:DataList>
<p><asp:ImageButton ID="btnNewAddress" runat="server" AlternateText="Add New Address" /></p>
</td></tr></table>
</form>
</body>
</html>
