<%@ Control AutoEventWireup="false" Inherits="AddressControlSmall" %>
<table>
<tr><td>Country</td><td><bvc:SelectDropDownList ID="CountryField" runat="server" AutoPostBack="True" CausesValidation="false" /></td></tr>
<tr><td>First Name</td><td><asp:TextBox ID="FirstNameField" runat="server" Columns="20" /> MI <asp:TextBox ID="MiddleInitialField" runat="server" Columns="2" /></td></tr>
<tr><td>Last Name</td><td><asp:TextBox ID="LastNameField" runat="server" Columns="20" /></td></tr>
<tr><td>Company</td><td><asp:TextBox ID="CompanyField" runat="server" Columns="30" /></td></tr>
<tr><td>Address</td><td><asp:TextBox ID="Street1Field" runat="server" Columns="30" /></td></tr>
<tr><td></td><td><asp:TextBox ID="Street2Field" runat="server" Columns="30" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="CityField" runat="server" Columns="20" /></td></tr>
<tr><td>State/Region</td><td><bvc:SelectDropDownList ID="lstState" runat="server" /><asp:TextBox ID="StateField" runat="server" Columns="20" /></td></tr>
<tr><td>Postal Code</td><td><asp:TextBox ID="PostalCodeField" runat="server" Columns="10" /></td></tr>
<tr><td>Phone</td><td><asp:TextBox ID="PhoneField" runat="server" Columns="20" /></td></tr>
</table>
