<%@ Page AutoEventWireup="false" Inherits="ReturnForm" %>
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
<div><asp:HyperLink ID="TrailHomeLink" runat="server" NavigateUrl="~/default.aspx" Text="Home" /> &gt; <asp:Label ID="lblTrailThisPage" runat="server" /></div>
<h1>Return Request Form</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:Panel ID="pnlForm" runat="server">
<asp:Label ID="lblIntroText" runat="server" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" />
<table>
<tr><td>Order Number</td><td><asp:TextBox ID="OrderNumberField" runat="server" Columns="30" /><asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="OrderNumberField" ErrorMessage="Please enter the order number" /></td></tr>
<tr><td>Order Date</td><td><bvc:DropdownDate ID="OrderDateField" runat="server" /></td></tr>
<tr><td>Ship To Name</td><td><asp:TextBox ID="ShipToNameField" runat="server" Columns="30" /><asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="ShipToNameField" ErrorMessage="Please enter the name the order was shipped to" /></td></tr>
<tr><td>Ship To Postal Code</td><td><asp:TextBox ID="ShipToPostalCodeField" runat="server" Columns="15" /><asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="ShipToPostalCodeField" ErrorMessage="Please enter the postal code the order was shipped to" /></td></tr>
<tr><td>Your Name</td><td><asp:TextBox ID="NameField" runat="server" Columns="30" /><asp:RequiredFieldValidator ID="RequiredFieldValidator4" runat="server" ControlToValidate="NameField" ErrorMessage="Please enter your name" /></td></tr>
<tr><td>Your Email</td><td><asp:TextBox ID="EmailField" runat="server" Columns="30" /><asp:RequiredFieldValidator ID="RequiredFieldValidator5" runat="server" ControlToValidate="EmailField" ErrorMessage="Please enter your email address" /></td></tr>
<tr><td>Phone Number</td><td><asp:TextBox ID="PhoneNumberField" runat="server" Columns="20" /><asp:RequiredFieldValidator ID="RequiredFieldValidator6" runat="server" ControlToValidate="PhoneNumberField" ErrorMessage="Please enter your phone number" /></td></tr>
<tr><td>Item Number</td><td><asp:TextBox ID="ItemNumberField" runat="server" Columns="30" /><asp:RequiredFieldValidator ID="RequiredFieldValidator7" runat="server" ControlToValidate="ItemNumberField" ErrorMessage="Please enter the item number" /></td></tr>
<tr><td>Item Description</td><td><asp:TextBox ID="ItemDescriptionField" runat="server" Columns="30" /></td></tr>
<tr><td valign="top">Reason for Return</td><td><asp:RadioButtonList ID="lstReason" runat="server">
<asp:ListItem Value="Defective" Text="Defective" Selected="True" />
<asp:ListItem Value="Wrong item shipped" Text="Wrong item shipped" />
<asp:ListItem Value="Not as described" Text="Not as described" />
<asp:ListItem Value="No longer needed" Text="No longer needed" />
<asp:ListItem Value="Other" Text="Other" />
</asp:RadioButtonList></td></tr>
<tr><td valign="top">Would you like a replacement?</td><td><asp:RadioButtonList ID="lstReplacement" runat="server">
<asp:ListItem Value="Yes" Text="Yes" Selected="True" />
<asp:ListItem Value="No" Text="No" />
</asp:RadioButtonList></td></tr>
<tr><td valign="top">Comments</td><td><asp:TextBox ID="CommentsField" runat="server" TextMode="MultiLine" Columns="40" Rows="5" /></td></tr>
</table>
<asp:Label ID="lblPolicy" runat="server" />
<p><asp:CheckBox ID="chkAgreeToTerms" runat="server" Text="I have read and agree to the return policy" /></p>
<asp:ImageButton ID="btnSubmit" runat="server" AlternateText="Submit" />
</asp:Panel>
<asp:Panel ID="pnlResult" runat="server">
<asp:Label ID="lblResult" runat="server" />
</asp:Panel>
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
