Imports System.Linq
Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.Discounting
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The marketing admin: sales and coupon discounts made through their pages and seen on the
''' product page and in the cart, then the rules they set run against the test database (sale
''' types, dates and scope; discount amounts, dates, products and minimums). The page tests remove
''' their products, shoppers, orders, sales and discounts (all named "MK"/"mk-").
''' </summary>
Public Class MarketingAdminTests
    Implements IDisposable

    ''' <summary>
    ''' Id of the sale the page test creates, kept so Dispose can delete it even when an assertion
    ''' fails before the test's own delete; zero means there is nothing to delete.
    ''' </summary>
    Private _saleID As Integer = 0
    ''' <summary>
    ''' Id of the coupon discount the cart test creates, handled by Dispose in the same way as
    ''' _saleID.
    ''' </summary>
    Private _discountID As Integer = 0

    Public Sub New()
        ' The page tests drive the running store, so their rows live in the store database;
        ' Cleanup runs first so rows left by an earlier failed run cannot change what the pages
        ' show.
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection string is set again before deleting because a rules test in this class
        ' switches to the test database with TestSite.UseTestDatabase, and the records to remove
        ' are in the store database.
        Db.ConnectionString = TestSite.StoreConnection
        If _saleID > 0 Then DiscountingServices.Sales.DeleteSale(_saleID)
        If _discountID > 0 Then DiscountingServices.Discounts.Delete(_discountID)
        Cleanup()
    End Sub

    Private Shared Sub Cleanup()
        ' Orders are found either by a line for an MK- product or by an mk- shopper; each order's
        ' line items, payments and coupons are deleted before the order row itself.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Order WHERE ID IN (SELECT OrderID FROM bvc_LineItem WHERE ProductID LIKE 'MK-%') OR UserID IN (SELECT ID FROM bvc_User WHERE UserName LIKE 'mk-%')").Rows
            For Each t As String In New String() {"bvc_LineItem", "bvc_OrderPayment", "bvc_OrderCoupon"}
                Db.Execute("DELETE FROM " & t & " WHERE OrderID = @p0", r("ID"))
            Next
            Db.Execute("DELETE FROM bvc_Order WHERE ID = @p0", r("ID"))
        Next
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_User WHERE UserName LIKE 'mk-%'").Rows
            ' The user's addresses are deleted before MembershipServices removes the user.
            Db.Execute("DELETE FROM bvc_UserAddress WHERE UserID = @p0", r("ID"))
            MembershipServices.DeleteUserByID(CInt(r("ID")))
        Next
        ' A sale is found only through a product link to an MK- product, so this pass runs before
        ' the products are deleted; a sale with no such link is left to Dispose and _saleID.
        For Each r As DataRow In Db.GetTable("SELECT DISTINCT SaleID FROM bvc_SaleXProduct WHERE ProductID LIKE 'MK-%'").Rows
            DiscountingServices.Sales.DeleteSale(CInt(r("SaleID")))
        Next
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Product WHERE ID LIKE 'MK-%'").Rows
            Products.Delete(r("ID").ToString)
        Next
        ' Only discounts whose coupon code starts with MK are removed here; discounts without a
        ' coupon are not matched by this query.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Discount WHERE CouponCode LIKE 'MK%'").Rows
            DiscountingServices.Discounts.Delete(CInt(r("ID")))
        Next
    End Sub

    Private Shared Sub NewProduct(ByVal id As String, ByVal listPrice As Decimal, ByVal price As Decimal, ByVal cost As Decimal)
        ' Any product left with this id is deleted first, so CreateNewProduct always starts from a
        ' fresh row with the given prices, 100 available and active status.
        Products.Delete(id)
        Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = "Mk " & id, .ListPrice = listPrice, .SitePrice = price, .SiteCost = cost, .ShippingWeight = 1D,
            .Status = Catalog.ProductStatus.Active, .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = 100})
    End Sub

    Private Shared Function Value(ByVal sql As String, ByVal ParamArray args() As Object) As String
        Dim v As Object = Db.Scalar(sql, args)
        Return If(v Is Nothing, Nothing, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Creates a $5-off sale for a $40 product through the admin pages, checks the stored row and
    ''' the $35 shown to a visitor, then deletes it and sees the price return to $40.
    ''' </summary>
    <Fact>
    Public Sub SaleIsCreatedWithAProductShownOnTheProductPageAndDeleted()
        NewProduct("MK-SALE", 0D, 40D, 0D)
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        b.Get("BVAdmin/products_sales.aspx")
        b.Post("btnAddDiscount")
        ' After btnAddDiscount the admin is redirected to the edit page of a new sale, and its id
        ' is taken from that URL; if the pattern does not match, CInt fails and the test stops
        ' before _saleID is set.
        Dim id As String = Regex.Match(b.Url, "products_sales_edit\.aspx\?id=(\d+)&doc=1").Groups(1).Value
        _saleID = CInt(id)
        ' Posting with __EVENTTARGET set to the radio button imitates the postback that switches
        ' the sale to the product sale type, which must happen before products can be searched for
        ' and added.
        b.Post(Nothing, "__EVENTTARGET", "rbSaleTypeProduct", "SaleType", "rbSaleTypeProduct")
        b.Post("btnFind", "KeywordField", "Mk MK-SALE")
        b.Post("btnAddProducts", "RowSelector", "on", "DiscountTypeList", "2", "AmountField", "5",
               "inEndDate", Date.Today.AddDays(30).ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture))
        Assert.Contains(">Mk MK-SALE</option>", b.Html)
        b.Post("SaveButton")
        Assert.EndsWith("products_sales.aspx", b.Url.ToLower)
        Assert.Contains("$5.00 off Site Price", b.Html)
        ' CONCAT_WS joins sale type, discount type, amount and the linked product with spaces; the
        ' amount comes back with four decimals, so 5 reads "5.0000".
        Assert.Equal("1 2 5.0000 MK-SALE", Value("SELECT CONCAT_WS(' ', s.SaleType, s.DiscountType, s.Amount, x.ProductID) FROM bvc_Sale s JOIN bvc_SaleXProduct x ON x.SaleID = s.ID WHERE s.ID = @p0", id))
        ' A new Browser is an anonymous visitor; the page must show the site price less the sale,
        ' 40 - 5 = 35.
        Assert.Contains("$35.00", New Browser().Get("productinfo.aspx?ProductID=MK-SALE"))

        ' The last EditButton on the sales list is taken as the new sale's button, which assumes
        ' the newest sale is listed last.
        b.Post(Regex.Matches(b.Html, "name=""([^""]*EditButton)""").Cast(Of Match).Last.Groups(1).Value)
        Assert.EndsWith("products_sales_edit.aspx?id=" & id, b.Url.ToLower)
        b.Post("CancelButton")
        b.Post(Regex.Matches(b.Html, "name=""([^""]*DeleteButton)""").Cast(Of Match).Last.Groups(1).Value)
        ' Summing both counts checks in one query that the sale row and all of its product links
        ' are gone.
        Assert.Equal("0", Value("SELECT (SELECT COUNT(*) FROM bvc_Sale WHERE ID = @p0) + (SELECT COUNT(*) FROM bvc_SaleXProduct WHERE SaleID = @p0)", id))
        Assert.Contains("$40.00", New Browser().Get("productinfo.aspx?ProductID=MK-SALE"))
    End Sub

    ''' <summary>
    ''' Creates a 10 percent coupon discount in the admin, has a new shopper apply it at checkout to
    ''' a $40 cart, checks the $4 order discount, then deletes the coupon from the list.
    ''' </summary>
    <Fact>
    Public Sub CouponIsCreatedTakenByTheCartAndDeleted()
        NewProduct("MK-KITE", 0D, 20D, 0D)
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        b.Get("BVAdmin/products_discounts.aspx")
        b.Post("btnAddDiscount")
        Dim id As String = Regex.Match(b.Url, "products_discounts_edit\.aspx\?id=(\d+)&doc=1").Groups(1).Value
        _discountID = CInt(id)
        b.Post("btnSave", "lstApplyTo", "1", "AmountField", "10", "lstAmountType", "2", "chkRequiredCoupon", "on", "CouponCodeField", " mksave ")
        Assert.EndsWith("products_discounts.aspx", b.Url.ToLower)
        Assert.Contains(">MKSAVE<", b.Html)
        Assert.Equal("1 2 10.0000 1 MKSAVE", Value("SELECT CONCAT_WS(' ', ApplyTo, AmountType, Amount, RequiresCoupon, CouponCode) FROM bvc_Discount WHERE ID = @p0", id))

        ' The shopper's user name starts with mk- so that Cleanup removes the user and the order
        ' the checkout creates.
        MembershipServices.CreateUser("mk-shopper@store.example", "mk-pass-1", "mk-shopper@store.example", "Ada", "Lovelace")
        Dim shopper As New Browser
        shopper.Get("login.aspx")
        shopper.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "mk-shopper@store.example", "LoginControl1$inPassword", "mk-pass-1")
        shopper.Get("productinfo.aspx?ProductID=MK-KITE")
        shopper.Post("btnAddButton", "inQty", "2")
        shopper.Post("btnCheckout")
        ' The state field takes a region id, so it is looked up in bvc_Region instead of being
        ' hard-coded; a complete address is what moves checkout on to the shipping step checked
        ' next.
        shopper.Post("ContinueButton", "FirstAddressControl$lstCountry", "en-US", "FirstAddressControl$firstNameField", "Ada", "FirstAddressControl$lastNameField", "Lovelace",
            "FirstAddressControl$address1Field", "12 Elm St", "FirstAddressControl$cityField", "Springfield",
            "FirstAddressControl$lstState", Value("SELECT ID FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'"), "FirstAddressControl$postalCodeField", "62701")
        Assert.EndsWith("Checkout_Shipping.aspx", shopper.Url)
        ' The code is entered in lower case and still matches the upper-case MKSAVE.
        shopper.Post("PromotionalCode1$btnApply", "PromotionalCode1$inCouponCode", "mksave")
        Assert.Contains("MKSAVE<br>", shopper.Html)
        ' Worked number: two kites at $20 make $40, and 10 percent of that is the stored order
        ' discount of 4.0000.
        Assert.Equal("4.0000", Value("SELECT o.OrderDiscountsTotal FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName = 'mk-shopper@store.example'"))

        ' With Singleline, the lazy .*? runs across lines to the first DeleteButton after the
        ' MKSAVE cell, which is taken as that row's delete button.
        b.Post(Regex.Match(b.Html, ">MKSAVE<.*?name=""([^""]*DeleteButton)""", RegexOptions.Singleline).Groups(1).Value)
        Assert.DoesNotContain(">MKSAVE<", b.Html)
        Assert.Null(Value("SELECT ID FROM bvc_Discount WHERE ID = @p0", id))
    End Sub

    ''' <summary>
    ''' The product is loaded fresh and run through the pricing pipeline, so SitePrice comes back
    ''' with any running sale applied and no price from an earlier call carries over.
    ''' </summary>
    Private Shared Function PriceOf(ByVal id As String) As Decimal
        Dim p As Catalog.Product = Products.GetProduct(id)
        Pipelines.ProductPricingPipeline.Run(p)
        Return p.SitePrice
    End Function

    <Fact>
    Public Sub SalesPriceByTheirDiscountTypeOnlyOnceStartedAndWithinTheirProductsOrCategories()
        TestSite.UseTestDatabase()
        ' All sales in the test database are removed so that only the sale made here can change
        ' these prices.
        Db.Execute("DELETE FROM bvc_Sale")
        NewProduct("MK-R1", 50D, 40D, 10D)
        NewProduct("MK-R2", 50D, 40D, 10D)
        Dim c As Catalog.Category = Categories.CreateNewCategory("Mk Rules", 0)
        Categories.AddProductToCategory(c.ID, "MK-R2")
        Dim s As Sale = DiscountingServices.Sales.CreateNewSale(SaleType.Product, SaleDiscountType.Percent, False, 30D, Now.AddDays(1), Now.AddDays(2))
        DiscountingServices.Sales.AddProductToSale("MK-R1", s.ID)
        Assert.Equal(40D, PriceOf("MK-R1"))
        ' The new start date is only set on the object; it takes effect when the first s.Update in
        ' the loop saves it.
        s.StartDate = Now.AddDays(-1)
        ' Percent: off the list price; Amount: percent off the site price; AmountOff: money off it;
        ' AdjustPrice and AdjustCost: percent or money above the site cost.
        For Each t As Object() In New Object()() {New Object() {SaleDiscountType.Percent, 30D, 35D}, New Object() {SaleDiscountType.Amount, 25D, 30D},
                                                  New Object() {SaleDiscountType.AmountOff, 12D, 28D}, New Object() {SaleDiscountType.AdjustPrice, 50D, 15D},
                                                  New Object() {SaleDiscountType.AdjustCost, 4D, 14D}}
            ' With list price 50, site price 40 and cost 10 each row works out as follows: Percent
            ' 30 gives 50 × 0.70 = 35, Amount 25 gives 40 × 0.75 = 30, AmountOff 12 gives 40 - 12
            ' = 28, AdjustPrice 50 gives 10 × 1.5 = 15, and AdjustCost 4 gives 10 + 4 = 14.
            s.DiscountType = CType(t(0), SaleDiscountType)
            s.Amount = CDec(t(1))
            Assert.True(s.Update())
            Assert.Equal(CDec(t(2)), PriceOf("MK-R1"))
        Next
        ' MK-R2 is not linked to the product sale, so its price is untouched.
        Assert.Equal(40D, PriceOf("MK-R2"))

        s.SaleType = SaleType.Category
        s.Update()
        DiscountingServices.Sales.AddCategoryToSale(c.ID, s.ID)
        Assert.Equal(40D, PriceOf("MK-R1"))
        Assert.Equal(14D, PriceOf("MK-R2"))
        Dim loaded As New Sale
        Assert.True(loaded.Load(s.ID))
        ' Loading the sale back shows its product link to MK-R1 is kept even though the sale now
        ' works by category.
        Assert.Equal("Mk MK-R1|Mk Rules", loaded.Products(0).Name & "|" & loaded.Categories(0).Name)
        DiscountingServices.Sales.RemoveCategoryFromSale(c.ID, s.ID)
        Assert.Equal(40D, PriceOf("MK-R2"))
        Assert.True(DiscountingServices.Sales.DeleteSale(s.ID))
        Assert.False(loaded.Load(s.ID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_SaleXProduct WHERE SaleID = @p0", s.ID))
    End Sub

    <Fact>
    Public Sub DiscountsTakeAmountOrPercentWithinTheirDatesProductsAndMinimums()
        TestSite.UseTestDatabase()
        ' All discounts in the test database are removed so that only the ones made here act on
        ' the cart.
        Db.Execute("DELETE FROM bvc_Discount")
        ' This shared setting is restored in the Finally block so later tests are not affected by
        ' it.
        WebAppSettings.DisableStrictInventory = True
        NewProduct("MK-D1", 0D, 20D, 0D)
        NewProduct("MK-D2", 0D, 10D, 0D)
        ' A bare order row is inserted and loaded as the cart; it holds 2 × 20 + 1 × 10 = 50 over
        ' 3 items.
        Dim cart As Orders.Order = OrderServices.GetExistingOrder(Db.Insert("INSERT INTO bvc_Order (LastUpdated) VALUES (NOW())"))
        OrderServices.AddItemToCart(New Orders.OrderItem With {.ProductID = "MK-D1", .InventoryKey = "0", .Qty = 2, .SitePrice = 20D, .OriginalBasePrice = 20D}, cart.ID)
        OrderServices.AddItemToCart(New Orders.OrderItem With {.ProductID = "MK-D2", .InventoryKey = "0", .Qty = 1, .SitePrice = 10D, .OriginalBasePrice = 10D}, cart.ID)
        Try
            Dim order As New Discount With {.ApplyTo = DiscountType.Order, .AmountType = DiscountAmountType.Amount, .Amount = 5D, .StartDate = Date.Today, .EndDate = Date.Today.AddDays(1), .QualifyQty = 4}
            Assert.True(DiscountingServices.Discounts.CreateNew(order))
            Pipelines.CartPipeline.Run(cart)
            Assert.Equal(0D, cart.OrderDiscountsTotal)
            order.QualifyQty = 3
            order.QualifyTotal = 50.01D
            DiscountingServices.Discounts.Update(order)
            Pipelines.CartPipeline.Run(cart)
            Assert.Equal(0D, cart.OrderDiscountsTotal)
            order.QualifyTotal = 40D
            DiscountingServices.Discounts.Update(order)
            Pipelines.CartPipeline.Run(cart)
            Assert.Equal(5D, cart.OrderDiscountsTotal)

            Dim product As New Discount With {.ApplyTo = DiscountType.Product, .AmountType = DiscountAmountType.Percent, .Amount = 25D, .StartDate = Date.Today.AddDays(1),
                                              .EndDate = Date.Today.AddDays(2), .RequiresCoupon = True, .CouponCode = " mk-quarter ", .MaxUsesPerCustomer = 1}
            DiscountingServices.Discounts.CreateNew(product)
            DiscountingServices.Discounts.AddProductToDiscount("MK-D2", product.ID)
            ' A lookup with the trimmed, lower-case code finds the discount stored with spaces,
            ' and the coupon is then added to the order in upper case.
            Assert.Equal(product.ID, DiscountingServices.Discounts.GetDiscountForCoupon("mk-quarter").ID)
            OrderServices.AddCouponToOrder("MK-QUARTER", cart.ID)
            Pipelines.CartPipeline.Run(cart)
            ' Items(1) is MK-D2; the 25 percent discount starts tomorrow, so its price stays 10.
            Assert.Equal(10D, cart.Items(1).AdjustedSitePrice)
            product.StartDate = Date.Today
            DiscountingServices.Discounts.Update(product)
            Pipelines.CartPipeline.Run(cart)
            ' Once the discount has started, MK-D1 keeps 20, MK-D2 gets 10 × 0.75 = 7.5, and the
            ' $5 order discount still applies alongside it.
            Assert.Equal("20 7.5 5", String.Join(" ", cart.Items(0).AdjustedSitePrice.ToString("0.##"), cart.Items(1).AdjustedSitePrice.ToString("0.##"), cart.OrderDiscountsTotal.ToString("0.##")))

            Assert.True(DiscountingServices.Discounts.Delete(product.ID))
            Assert.Null(DiscountingServices.Discounts.GetByID(product.ID))
            Assert.Equal(0, DiscountingServices.Discounts.GetProductsForDiscount(product.ID).Rows.Count)
            Pipelines.CartPipeline.Run(cart)
            Assert.Equal(10D, cart.Items(1).AdjustedSitePrice)
        Finally
            WebAppSettings.DisableStrictInventory = False
        End Try
    End Sub

End Class
