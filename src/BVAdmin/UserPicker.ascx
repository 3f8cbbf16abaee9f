<%@ Control AutoEventWireup="false" Inherits="UserPicker" %>
<bvc:SelectDropDownList ID="lstSearchType" runat="server">
<asp:ListItem Value="Username">Username</asp:ListItem>
<asp:ListItem Value="Email">Email</asp:ListItem>
<asp:ListItem Value="FirstName">First Name</asp:ListItem>
<asp:ListItem Value="LastName">Last Name</asp:ListItem>
</bvc:SelectDropDownList>
<asp:TextBox ID="KeywordField" runat="server" />
<asp:ImageButton ID="btnFind" runat="server" AlternateText="Find" />
<div id="OuterDiv" runat="server">
<asp:DataGrid ID="dgUsers" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" PageSize="20">
<Columns>
<mb:RowSelectorColumn AllowSelectAll="true" />
<asp:BoundColumn DataField="UserName" HeaderText="Username" />
<asp:BoundColumn DataField="Email" HeaderText="Email" />
<asp:BoundColumn DataField="FirstName" HeaderText="First Name" />
<asp:BoundColumn DataField="LastName" HeaderText="Last Name" />
</Columns>
</asp:DataGrid>
</div>
