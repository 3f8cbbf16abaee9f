<%@ Page AutoEventWireup="false" Inherits="Checkout_Address" %>
<%@ Register TagPrefix="uc" TagName="Header" Src="Header.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="Footer.ascx" %>
<%@ Register TagPrefix="uc" TagName="CategoryList" Src="CategoryList.ascx" %>
<%@ Register TagPrefix="uc" TagName="SearchBox" Src="SearchBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="LoginStatusControl" Src="LoginStatusControl.ascx" %>
<%@ Register TagPrefix="uc" TagName="MiniCartTotal" Src="minicarttotal.ascx" %>
<%@ Register TagPrefix="uc" TagName="AddressControl" Src="AddressControl.ascx" %>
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
<h1>Checkout: Address</h1>
<bvc:WebPageMessage ID="msg" runat="server" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" />
<asp:ImageButton ID="btnContinue2" runat="server" AlternateText="Continue" CausesValidation="false" />
<asp:Panel ID="AddressBookPanel" runat="server">
<h2>Address Book</h2>
<asp:Label ID="AddressBookDescription" runat="server" Text="Choose an address from your address book:" />
<asp:DataList ID="AddressList" runat="server" RepeatColumns="3" RepeatDirection="Horizontal">
<ItemTemplate>
<asp:Label ID="AddressDisplay" runat="server" /><br />
<asp:ImageButton ID="EditButton" runat="server" CommandName="Edit" AlternateText="Bill To" CausesValidation="false" />
<asp:ImageButton ID="UpdateButton" runat="server" CommandName="Update" AlternateText="Ship To" CausesValidation="false" />
</ItemTemplate>
</asp:DataList>
</asp:Panel>
<asp:Panel ID="pnl" runat="server">
<h2><asp:Label ID="lblFirstAddressTitle" runat="server" /></h2>
<asp:Label ID="lblFirstAddressInstructions" runat="server" />
<uc:AddressControl ID="FirstAddressControl" runat="server" />
<asp:CheckBox ID="chkBillShipSame" runat="server" Checked="True" Text="My billing address is the same as my shipping address" />
</asp:Panel>
<asp:ImageButton ID="btnContinue3" runat="server" AlternateText="Continue" CausesValidation="false" />
<asp:Panel ID="pnlSecondAddress" runat="server">
<asp:Literal ID="litSecondAddressHeader" runat="server" />
<h2><asp:Label ID="lblSecondAddressTitle" runat="server" /></h2>
<asp:Label ID="lblSecondAddressInstructions" runat="server" />
<uc:AddressControl ID="SecondAddressControl" runat="server" />
<asp:Literal ID="litSecondAddressFooter" runat="server" />
</asp:Panel>
<asp:ImageButton ID="ContinueButton" runat="server" AlternateText="Continue" CausesValidation="false" />
</td>
</tr></table>
<uc:Footer ID="Footer1" runat="server" />
</form>
</body>
</html>
