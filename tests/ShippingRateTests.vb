Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Shipping
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' What the store's shipping methods cost a cart, run against the test database: the level each
''' rate type picks, the method's adjustment, the store's handling fee, and the countries a method
''' does not serve.
''' </summary>
Public Class ShippingRateTests

    ''' <summary>
    ''' A cart shipping to the country: 2 items at 10.00 weighing 1.5 each, and 1 at 15.00 weighing
    ''' 4 that does not ship. So 3 items, a subtotal of 35.00 and a shipping weight of 3.
    ''' </summary>
    Private Shared Function NewCart(ByVal countryCode As String) As Orders.Order
        ' Db.Insert's return value is used as the new order's ID, and the country code is stored
        ' as ShipCountryCode, the field the country-restriction test relies on.
        Dim id As Integer = Db.Insert("INSERT INTO bvc_Order (LastUpdated, ShipCountryCode) VALUES (NOW(), @p0)", countryCode)
        ' Both line items go into one statement; only the second has NonShipping set, so it counts
        ' toward item count and subtotal but not toward shipping weight (2 × 1.5 = 3).
        Db.Execute("INSERT INTO bvc_LineItem (OrderID, Quantity, BasePrice, Weight, NonShipping) VALUES (@p0, 2, 10, 1.5, 0), (@p0, 1, 15, 4, 1)", id)
        ' The order is read back through OrderServices rather than built in memory, so it carries
        ' the line items just inserted.
        Return OrderServices.GetExistingOrder(id)
    End Function

    ''' <summary>
    ''' A new method of the type with the adjustment and levels (threshold, charge, threshold, ...).
    ''' </summary>
    Private Shared Function NewMethod(ByVal type As Integer, ByVal adjustment As Decimal, ByVal adjustmentType As ShippingMethodAdjustmentType, ByVal ParamArray levels() As Decimal) As Integer
        ' The integer is cast straight to ShippingMethodType2, so each test picks the rate type by
        ' its number; the name only needs to be readable.
        Dim m As New ShipMethod With {.Name = "Sr " & type, .Type = CType(type, ShippingMethodType2), .Adjustment = adjustment, .AdjustmentType = adjustmentType}
        ' The method is saved before its levels are created, and the ID it has after Save is what
        ' the tests later match against ServiceCode.
        m.Save()
        ' Levels are read in pairs (threshold, charge); with an odd count the last value is
        ' dropped, and with none the method has no levels at all.
        For i As Integer = 0 To levels.Length - 2 Step 2
            m.CreateNewLevel(levels(i), levels(i + 1))
        Next
        Return m.ID
    End Function

    Private Shared Function Offered(ByVal order As Orders.Order, ByVal methodID As Integer) As AvailableShippingMethod
        ' Array.Find returns Nothing when no offered method has that ServiceCode, which is how the
        ' restriction test sees a method that is not offered.
        Return Array.Find(ShippingServices.GetAvailableShippingMethodsForOrder(order), Function(a) a.ServiceCode = methodID)
    End Function

    Private Shared Sub UseHandlingFee(ByVal fee As Decimal, ByVal type As HandlingFeeType)
        WebAppSettings.HandlingFee = fee
        WebAppSettings.HandlingFeeType = type
    End Sub

    <Fact>
    Public Sub EachRateTypeChargesTheLevelOfTheHighestThresholdTheCartIsAbove()
        TestSite.UseTestDatabase()
        ' The handling fee lives in shared WebAppSettings, so it is zeroed first to make each cost
        ' the rate alone.
        UseHandlingFee(0D, HandlingFeeType.FixedAmount)
        Dim cart As Orders.Order = NewCart("en-US")
        ' Weight is 3, which is not above the 3 threshold, so the 2.5 level applies: 5.
        Dim byWeight As Integer = NewMethod(3, 0D, ShippingMethodAdjustmentType.Fixed, 0D, 4D, 2.5D, 5D, 3D, 6D)
        ' Subtotal 35 is not above 35, so the 30 level wins: 6.5.
        Dim byTotal As Integer = NewMethod(2, 0D, ShippingMethodAdjustmentType.Fixed, 0D, 3D, 30D, 6.5D, 35D, 8D)
        Dim byCount As Integer = NewMethod(4, 0D, ShippingMethodAdjustmentType.Fixed, 0D, 2D, 2D, 4D, 3D, 7D)
        ' Count 3 is above 2, so the charge is 1.5 per item: 3 × 1.5 = 4.5.
        Dim byCountPerItem As Integer = NewMethod(5, 0D, ShippingMethodAdjustmentType.Fixed, 0D, 1D, 2D, 1.5D)
        ' The only threshold, 10, exceeds the weight of 3, so no level applies and the cost is 0.
        Dim aboveNone As Integer = NewMethod(3, 0D, ShippingMethodAdjustmentType.Fixed, 10D, 9D)
        ' With no levels, the fixed adjustment of 7 is the whole cost.
        Dim fixedPrice As Integer = NewMethod(1, 7D, ShippingMethodAdjustmentType.Fixed)
        Assert.Equal(5D, Offered(cart, byWeight).Cost)
        Assert.Equal(6.5D, Offered(cart, byTotal).Cost)
        Assert.Equal(4D, Offered(cart, byCount).Cost)
        Assert.Equal(4.5D, Offered(cart, byCountPerItem).Cost)
        Assert.Equal(0D, Offered(cart, aboveNone).Cost)
        Assert.Equal(7D, Offered(cart, fixedPrice).Cost)
    End Sub

    <Fact>
    Public Sub AdjustmentAndHandlingFeeAreAddedToTheRate()
        TestSite.UseTestDatabase()
        Dim cart As Orders.Order = NewCart("en-US")
        ' Count 3 hits the 0 level, giving 4; plus 50% makes 6, while the fixed 1.25 variant makes
        ' 5.25.
        Dim percent As Integer = NewMethod(4, 50D, ShippingMethodAdjustmentType.Percent, 0D, 4D)
        Dim amount As Integer = NewMethod(4, 1.25D, ShippingMethodAdjustmentType.Fixed, 0D, 4D)
        Dim fixedPrice As Integer = NewMethod(1, 5D, ShippingMethodAdjustmentType.Fixed)
        Try
            UseHandlingFee(0D, HandlingFeeType.FixedAmount)
            Assert.Equal(6D, Offered(cart, percent).Cost)
            Assert.Equal(5.25D, Offered(cart, amount).Cost)
            UseHandlingFee(2D, HandlingFeeType.FixedAmount)
            Assert.Equal(7D, Offered(cart, fixedPrice).Cost)
            ' Per item, the fee counts all 3 items, including the one that does not ship: 5 + 2 ×
            ' 3 = 11.
            UseHandlingFee(2D, HandlingFeeType.PerItem)
            Assert.Equal(11D, Offered(cart, fixedPrice).Cost)
            ' The percentage is taken on the 35 subtotal: 10% is 3.5, so 5 + 3.5 = 8.5, and the
            ' percent method gives 6 + 3.5 = 9.5.
            UseHandlingFee(10D, HandlingFeeType.OrderPercentage)
            Assert.Equal(8.5D, Offered(cart, fixedPrice).Cost)
            Assert.Equal(9.5D, Offered(cart, percent).Cost)
            Assert.True(ShippingServices.ApplyAvailableShippingMethodToOrder(cart, Offered(cart, fixedPrice)))
            ' Applying the method stores rate and fee in separate columns, 5 and 3.5, rather than
            ' their 8.5 sum.
            Assert.Equal("5.0000 3.5000", Db.Scalar("SELECT CONCAT(ShippingTotal, ' ', HandlingFee) FROM bvc_Order WHERE ID = @p0", cart.ID))
        Finally
            ' The fee is reset even on failure, because WebAppSettings outlives the test.
            UseHandlingFee(0D, HandlingFeeType.FixedAmount)
        End Try
    End Sub

    <Fact>
    Public Sub MethodRestrictedFromTheCartsCountryIsNotOffered()
        TestSite.UseTestDatabase()
        Dim restricted As New ShipMethod
        restricted.Load(NewMethod(1, 5D, ShippingMethodAdjustmentType.Fixed))
        ' The restriction is added to the loaded, saved method, and it is keyed by the same code
        ' the cart stores as ShipCountryCode.
        restricted.AddCountryRestriction("en-GB")
        Dim everywhere As Integer = NewMethod(1, 9D, ShippingMethodAdjustmentType.Fixed)
        Dim toBritain As Orders.Order = NewCart("en-GB")
        Assert.Null(Offered(toBritain, restricted.ID))
        Assert.NotNull(Offered(toBritain, everywhere))
        ' The restriction blocks only the listed country; the same method is still offered to a US
        ' cart.
        Assert.NotNull(Offered(NewCart("en-US"), restricted.ID))
    End Sub

End Class
