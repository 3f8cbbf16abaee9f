<%@ Control AutoEventWireup="false" Inherits="AdminTabs" %>
<div class="AdminTabs">
<a href="admindefault.aspx"><asp:Image ID="imgHome" runat="server" ImageUrl="../images/buttons/admin/MenuHomeOff.gif" AlternateText="Home" /></a>
<a href="products_products.aspx"><asp:Image ID="imgProducts" runat="server" AlternateText="Products" /></a>
<a href="content_Homepage.aspx"><asp:Image ID="imgContent" runat="server" AlternateText="Content" /></a>
<a href="people_Users.aspx"><asp:Image ID="imgPeople" runat="server" AlternateText="People" /></a>
<a href="Orders_Default.aspx"><asp:Image ID="imgOrders" runat="server" AlternateText="Orders" /></a>
<a href="sales.aspx"><asp:Image ID="imgReports" runat="server" AlternateText="Reports" /></a>
<a href="Configuration_Display.aspx"><asp:Image ID="imgSettings" runat="server" AlternateText="Settings" /></a>
<a href="../default.aspx"><asp:Image ID="imgToStore" runat="server" ImageUrl="../images/buttons/admin/MenuToStore.gif" AlternateText="Go to Store" /></a>
</div>
<div id="ProductMenu" runat="server" class="AdminSubMenu">
<a href="products_products.aspx">Products</a> |
<a href="products_categories.aspx">Categories</a> |
<a href="Products_ProductChoices.aspx">Shared Choices</a> |
<a href="Products_ProductProperties.aspx">Properties</a> |
<a href="Products_Discounts.aspx">Discounts</a> |
<a href="products_sales.aspx">Sales</a> |
<a href="products_inventory2.aspx">Inventory</a> |
<a href="Inventory.aspx">Inventory Import/Export</a> |
<a href="products_ReviewsToModerate.aspx">Reviews to Moderate</a> |
<a href="products_amazon.aspx">Amazon Import</a>
</div>
<bvc:WebPageMessage ID="msgOpenClosed" runat="server" />
