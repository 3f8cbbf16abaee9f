<%@ Control AutoEventWireup="false" Inherits="AddressControl" %>
<table>
<tr><td>Country</td><td><bvc:SelectDropDownList ID="lstCountry" runat="server" AutoPostBack="True" CausesValidation="false" />
<asp:ImageButton ID="btnCountry" runat="server" AlternateText="Select Country" CausesValidation="false" /></td></tr>
<tr><td>First Name</td><td><asp:TextBox ID="firstNameField" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valFirstName" runat="server" ControlToValidate="firstNameField" ErrorMessage="Please enter a first name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr id="MiddleInitialRow" runat="server"><td>Middle Initial</td><td><asp:TextBox ID="MiddleInitialField" runat="server" Columns="2" /></td></tr>
<tr><td>Last Name</td><td><asp:TextBox ID="lastNameField" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valLastName" runat="server" ControlToValidate="lastNameField" ErrorMessage="Please enter a last name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr id="CompanyNameRow" runat="server"><td>Company</td><td><asp:TextBox ID="CompanyField" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valCompany" runat="server" ControlToValidate="CompanyField" ErrorMessage="Please enter a company name" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>Address</td><td><asp:TextBox ID="address1Field" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valAddress" runat="server" ControlToValidate="address1Field" ErrorMessage="Please enter an address" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td></td><td><asp:TextBox ID="address2Field" runat="server" Columns="40" /></td></tr>
<tr><td>City</td><td><asp:TextBox ID="cityField" runat="server" Columns="30" />
<asp:RequiredFieldValidator ID="valCity" runat="server" ControlToValidate="cityField" ErrorMessage="Please enter a city" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr><td>State/Region</td><td><bvc:SelectDropDownList ID="lstState" runat="server" />
<asp:TextBox ID="stateField" runat="server" Columns="30" />
<asp:Label ID="lblStateError" runat="server" /></td></tr>
<tr><td>Postal Code</td><td><asp:TextBox ID="postalCodeField" runat="server" Columns="10" />
<asp:RequiredFieldValidator ID="valPostalCode" runat="server" ControlToValidate="postalCodeField" ErrorMessage="Please enter a postal code" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr id="PhoneRow" runat="server"><td>Phone</td><td><asp:TextBox ID="PhoneNumberField" runat="server" Columns="20" />
<asp:RequiredFieldValidator ID="valPhone" runat="server" ControlToValidate="PhoneNumberField" ErrorMessage="Please enter a phone number" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr id="FaxRow" runat="server"><td>Fax</td><td><asp:TextBox ID="FaxNumberField" runat="server" Columns="20" />
<asp:RequiredFieldValidator ID="valFax" runat="server" ControlToValidate="FaxNumberField" ErrorMessage="Please enter a fax number" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
<tr id="WebSiteURLRow" runat="server"><td>Web Site</td><td><asp:TextBox ID="WebSiteURLField" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="valWebSite" runat="server" ControlToValidate="WebSiteURLField" ErrorMessage="Please enter a web site address" Display="Dynamic">*</asp:RequiredFieldValidator></td></tr>
</table>
