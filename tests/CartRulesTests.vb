Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The rules the cart rests on, run against the test database: the stock its lines hold, lines of
''' the same item, coupons, the totals with shipping, handling and the tax of the ship-to address,
''' and the check of a card number against its type.
''' </summary>
Public Class CartRulesTests

    Private Shared Sub NewProduct(ByVal id As String, ByVal price As Decimal, ByVal stock As Integer)
        ' Deleting first lets a rerun start from the given price and stock.
        Products.Delete(id)
        Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = id, .SitePrice = price, .Status = Catalog.ProductStatus.Active, .InventoryAvailableQty = stock})
    End Sub

    Private Shared Function NewCart() As Orders.Order
        ' The ID that Db.Insert returns for the bare order row is loaded as the cart.
        Return OrderServices.GetExistingOrder(Db.Insert("INSERT INTO bvc_Order (LastUpdated) VALUES (NOW())"))
    End Function

    Private Shared Function Add(ByVal cart As Orders.Order, ByVal productID As String, ByVal qty As Integer, ByVal price As Decimal, Optional ByVal description As String = "") As Orders.OrderItem
        Dim item As New Orders.OrderItem With {.ProductID = productID, .InventoryKey = "0", .Qty = qty, .SitePrice = price, .OriginalBasePrice = price, .DisplayDescription = description}
        OrderServices.AddItemToCart(item, cart.ID)
        Return item
    End Function

    Private Shared Function Stock(ByVal productID As String) As Integer
        Return Products.GetProduct(productID).InventoryAvailableQty
    End Function

    ''' <summary>
    ''' Makes a coupon-only discount valid from yesterday to tomorrow, usable once per customer, and
    ''' returns the highest discount ID as text.
    ''' </summary>
    Private Shared Function NewCoupon(ByVal applyTo As Integer, ByVal amountType As Integer, ByVal amount As Decimal, ByVal code As String) As String
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_Discount (ApplyTo, AmountType, Amount, StartDate, EndDate, RequiresCoupon, CouponCode, MaxUsesPerCustomer) " & _
            "VALUES (@p0, @p1, @p2, NOW() - INTERVAL 1 DAY, NOW() + INTERVAL 1 DAY, 1, @p3, 1)", applyTo, amountType, amount, code)
        Return TestSite.Scalar(TestSite.TestConnection, "SELECT CAST(MAX(ID) AS CHAR) FROM bvc_Discount")
    End Function

    <Fact>
    Public Sub CartLinesHoldTheirStockUntilRemovedAndTakeNoneWithoutStrictInventory()
        TestSite.UseTestDatabase()
        WebAppSettings.DisableInventory = False
        WebAppSettings.DisableStrictInventory = False
        NewProduct("CR-STOCK", 10D, 10)
        Dim cart As Orders.Order = NewCart()
        Add(cart, "CR-STOCK", 3, 10D)
        ' Same product with no description: merged into the first line, giving 5. The engraved
        ' line stays separate, giving "5,1". Stock falls from 10 by 6, to 4.
        Dim merged As Orders.OrderItem = Add(cart, "CR-STOCK", 2, 10D)
        Dim engraved As Orders.OrderItem = Add(cart, "CR-STOCK", 1, 10D, "<br>Engraving Ada")
        Assert.Equal("5,1", TestSite.Scalar(TestSite.TestConnection, "SELECT GROUP_CONCAT(Quantity ORDER BY ID) FROM bvc_LineItem WHERE OrderID = " & cart.ID))
        Assert.Equal(4, Stock("CR-STOCK"))
        ' With True, the 5 units return to stock (4 to 9); with False, the engraved unit does not,
        ' so stock stays 9.
        Assert.True(OrderServices.OrderItems.Delete(merged.ID, True))
        Assert.Equal(9, Stock("CR-STOCK"))
        Assert.True(OrderServices.OrderItems.Delete(engraved.ID, False))
        Assert.Equal(9, Stock("CR-STOCK"))
        Try
            WebAppSettings.DisableStrictInventory = True
            ' Without strict inventory, adding 4 takes nothing from stock.
            Add(cart, "CR-STOCK", 4, 10D)
            Assert.Equal(9, Stock("CR-STOCK"))
        Finally
            WebAppSettings.DisableStrictInventory = False
        End Try
    End Sub

    <Fact>
    Public Sub CouponsTakeProductDiscountsBeforeOrderDiscountsAndAWrongCodeNothing()
        TestSite.UseTestDatabase()
        ' Only the two coupons made below apply.
        TestSite.Execute(TestSite.TestConnection, "DELETE FROM bvc_Discount")
        WebAppSettings.DisableStrictInventory = True
        NewProduct("CR-A", 20D, 100)
        NewProduct("CR-B", 10D, 100)
        ' This order coupon takes 10 percent of the order in the figures below.
        NewCoupon(1, 2, 10D, "CR-ORDER")
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_DiscountXProduct (DiscountID, ProductID) VALUES (@p0, 'CR-A')", NewCoupon(2, 1, 3D, "CR-PRODUCT"))
        Dim cart As Orders.Order = NewCart()
        Add(cart, "CR-A", 2, 20D)
        Add(cart, "CR-B", 1, 10D)

        ' An unknown code finds a discount with ID 0 and changes nothing. The lower-case codes
        ' below match the stored upper-case codes.
        Assert.Equal(0, DiscountingServices.Discounts.GetDiscountForCoupon("cr-wrong").ID)
        OrderServices.AddCouponToOrder("cr-wrong", cart.ID)
        Pipelines.CartPipeline.Run(cart)
        Assert.Equal(50D, cart.SubTotal)
        OrderServices.AddCouponToOrder("cr-order", cart.ID)
        Pipelines.CartPipeline.Run(cart)
        Assert.Equal(5D, cart.OrderDiscountsTotal)
        Assert.Equal(45D, cart.SubTotal)
        OrderServices.AddCouponToOrder("cr-product", cart.ID)
        Pipelines.CartPipeline.Run(cart)
        ' The product coupon comes first: CR-A drops from 20 to 17. The order coupon then takes 10
        ' percent of 2×17 + 10 = 44, that is 4.4, leaving 39.6.
        Assert.Equal(17D, cart.Items(0).AdjustedSitePrice)
        Assert.Equal(4.4D, cart.OrderDiscountsTotal)
        ' Reloaded from the database, so the discounted subtotal was saved.
        Assert.Equal(39.6D, OrderServices.GetExistingOrder(cart.ID).SubTotal)
        WebAppSettings.DisableStrictInventory = False
    End Sub

    <Fact>
    Public Sub TotalsAddShippingHandlingAndTheTaxOfTheShipToRegionAndPostalCode()
        TestSite.UseTestDatabase()
        TestSite.Execute(TestSite.TestConnection, "DELETE FROM bvc_Tax")
        WebAppSettings.DisableStrictInventory = True
        WebAppSettings.HandlingFee = 2D
        WebAppSettings.HandlingFeeType = Shipping.HandlingFeeType.FixedAmount
        Dim illinois As String = TestSite.Scalar(TestSite.TestConnection, "SELECT CAST(ID AS CHAR) FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'")
        ' Illinois 6 percent, postal code 62701 a further 1.5 percent, and a Canadian 20 percent
        ' that this cart never meets.
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_Tax (CountryCode, RegionID, PostalCode, TaxClass, Rate) VALUES ('en-US', @p0, '', 0, 6), ('en-US', 0, '62701', 0, 1.5), ('en-CA', 0, '', 0, 20)", illinois)
        NewProduct("CR-TAX", 100D, 100)
        ' A fixed 10 shipping; with the fixed handling fee of 2, the offer costs 12.
        Dim method As New Shipping.ShipMethod With {.Name = "Cr Fixed", .Type = Shipping.ShippingMethodType2.FixedPrice, .Adjustment = 10D}
        method.Save()
        Dim cart As Orders.Order = OrderServices.GetExistingOrder(Db.Insert("INSERT INTO bvc_Order (LastUpdated, ShipCountryCode, ShipStateCode, ShipPostalCode) VALUES (NOW(), 'en-US', @p0, '62701')", illinois))
        Add(cart, "CR-TAX", 1, 100D)
        ' A tax-exempt, non-shipping gift certificate of 25, which adds to the total but not to
        ' tax.
        OrderServices.AddItemToCart(New Orders.OrderItem With {.ProductID = "GIFTCERTIFICATE", .InventoryKey = "0", .Qty = 1, .SitePrice = 25D, .TaxExempt = True, .NonShipping = True}, cart.ID)
        ' Reloaded so that both lines and the ship-to address are on the cart.
        cart = OrderServices.GetExistingOrder(cart.ID)
        Try
            ' The store's offer for this method is found by its ServiceCode, which matches the
            ' method's ID.
            Dim offer As Shipping.AvailableShippingMethod = Array.Find(ShippingServices.GetAvailableShippingMethodsForOrder(cart), Function(a) a.ServiceCode = method.ID)
            Assert.Equal(12D, offer.Cost)
            Assert.True(ShippingServices.ApplyAvailableShippingMethodToOrder(cart, offer))
            cart.Calculate()
            ' Tax is 7.5 percent of the 100 product only, giving 7.5. Grand total: 100 + 25 + 10 +
            ' 2 + 7.5 = 144.5.
            Assert.Equal("10 2 7.5 144.5", String.Join(" ", cart.ShippingTotal.ToString("0.##"), cart.HandlingFee.ToString("0.##"), cart.TaxTotal.ToString("0.##"), cart.GrandTotal.ToString("0.##")))
            WebAppSettings.ChargeTaxOnShipping = True
            cart.Calculate()
            ' Taxing shipping adds 7.5 percent of the 10 shipping, but not of the handling fee:
            ' 7.5 + 0.75.
            Assert.Equal(8.25D, cart.TaxTotal)
            cart.ShippingAddress.PostalCode = "62999"
            cart.Calculate()
            ' With another postal code only Illinois' 6 percent applies: 6 + 0.6.
            Assert.Equal(6.6D, cart.TaxTotal)
        Finally
            WebAppSettings.ChargeTaxOnShipping = False
            WebAppSettings.HandlingFee = 0D
            WebAppSettings.DisableStrictInventory = False
            method.DeleteMethod(method.ID.ToString)
        End Try
    End Sub

    <Fact>
    Public Sub CardNumberMustFitItsTypesPrefixAndLengthAndPassTheLuhnCheck()
        Dim v As New TorriTra.Utilities.CreditCardValidator
        For Each card As String In New String() {"V 4111111111111111", "V 4222222222222", "M 5555555555554444", "M 2223000048400011", "A 378282246310005",
                                                 "D 6011111111111117", "C 30569309025904", "J 3530111333300000"}
            ' The first letter is the card type, and the digits start after the space.
            Assert.True(v.ValidateCard(card.Substring(2), card.Substring(0, 1)), card)
        Next
        ' A Visa number checked as type M fails the type check.
        Assert.False(v.ValidateCard("4111111111111111", "M"))
        Assert.Contains("does not match the card type", v.ErrorMessage)
        ' One digit short fails with the same message.
        Assert.False(v.ValidateCard("411111111111111", "V"))
        Assert.Contains("does not match the card type", v.ErrorMessage)
        ' A changed last digit fails the Luhn check.
        Assert.False(v.ValidateCard("4111111111111112", "V"))
        Assert.Contains("not valid", v.ErrorMessage)
        Assert.False(v.ValidateCard("4111-1111-1111-1111", "V"))
        Assert.Contains("digits only", v.ErrorMessage)
        ' CleanCardNumber strips spaces and dashes before a number is checked.
        Assert.Equal("4111111111111111", v.CleanCardNumber(" 4111-1111 1111 1111 "))
    End Sub

End Class
