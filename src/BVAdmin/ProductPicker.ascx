<%@ Control AutoEventWireup="false" Inherits="ProductPicker" %>
<table>
<tr><td>
<bvc:SelectDropDownList ID="SearchTypeField" runat="server" AutoPostBack="true">
<asp:ListItem Value="Keyword">Keyword</asp:ListItem>
<asp:ListItem Value="Type">Product Type</asp:ListItem>
<asp:ListItem Value="Category">Category</asp:ListItem>
<asp:ListItem Value="Vendor">Vendor</asp:ListItem>
<asp:ListItem Value="Manufacturer">Manufacturer</asp:ListItem>
</bvc:SelectDropDownList>
<asp:TextBox ID="KeywordField" runat="server" />
<bvc:SelectDropDownList ID="ProductTypeField" runat="server" Visible="false" />
<bvc:SelectDropDownList ID="VendorField" runat="server" Visible="false" />
<bvc:SelectDropDownList ID="ManufacturerField" runat="server" Visible="false" />
<asp:ImageButton ID="btnFind" runat="server" AlternateText="Find" CausesValidation="false" />
</td></tr>
<tr id="RowCategoryGrid" runat="server" visible="false"><td>
<asp:Label ID="CurrentCategory" runat="server" /><br />
<asp:Repeater ID="CategoryRepeater" runat="server">
<ItemTemplate><asp:LinkButton ID="btnCategory" runat="server" CausesValidation="false" /><br /></ItemTemplate>
</asp:Repeater>
</td></tr>
<tr><td>
<asp:DataGrid ID="dgProducts" runat="server" AutoGenerateColumns="false" DataKeyField="ID" AllowPaging="true" PageSize="20" CellPadding="3">
<Columns>
<mb:RowSelectorColumn AllowSelectAll="true" />
<asp:BoundColumn DataField="ID" HeaderText="ID" />
<asp:BoundColumn DataField="ProductName" HeaderText="Name" />
<asp:BoundColumn DataField="InventoryStatus" HeaderText="Status" />
</Columns>
<PagerStyle Mode="NumericPages" />
</asp:DataGrid>
</td></tr>
</table>
