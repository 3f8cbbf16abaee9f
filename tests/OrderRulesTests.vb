Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Interfaces

''' <summary>
''' The rules the orders admin rests on, run against the test database: how an order's payment,
''' shipping and complete status are worked out, which orders the order manager's modes, date
''' ranges and the other searches find, and the card terminal with the stand-in processor. Each
''' test places its own orders (numbered "OR-...", see OrdersAdminTests.NewOrder) and removes them.
''' </summary>
Public Class OrderRulesTests
    Implements IDisposable

    Public Sub New()
        ' Each test's OR- orders are removed before and after it, so a failed run leaves none
        ' behind for the next searches.
        TestSite.UseTestDatabase()
        OrdersAdminTests.DeleteOrders("OR-")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OrdersAdminTests.DeleteOrders("OR-")
    End Sub

    ''' <summary>
    ''' Records a cash payment, has the payment status worked out again, and returns the status read
    ''' back from the stored order.
    ''' </summary>
    Private Shared Function Paid(ByVal orderID As Integer, ByVal amount As Decimal, Optional ByVal type As PaymentRecordType = PaymentRecordType.Received, Optional ByVal authorizationOnly As Boolean = False) As OrderPaymentStatus
        OrderServices.OrderPayments.CreateNew(New OrderPayment With {.OrderID = orderID, .Amount = amount, .PaymentMethod = PaymentMethod.Cash, .PaymentType = type, .AuthorizationOnly = authorizationOnly})
        Assert.True(OrderServices.EvaluateOrderPaymentStatus(orderID))
        Return OrderServices.GetExistingOrder(orderID).PaymentStatus
    End Function

    Private Shared Function Shipped(ByVal orderID As Integer, ByVal kites As Integer, ByVal lamps As Integer) As OrderShippingStatus
        ' The MySQL IF gives the OA-KITE line the kites count and every other line, including a
        ' non-shipping one, the lamps count.
        Db.Execute("UPDATE bvc_LineItem SET QtyShipped = IF(ProductID = 'OA-KITE', @p1, @p2) WHERE OrderID = @p0", orderID, kites, lamps)
        Assert.True(OrderServices.EvaluateOrderShippingStatus(orderID))
        Return OrderServices.GetExistingOrder(orderID).ShippingStatus
    End Function

    Private Shared Function StatusAfterCompleteCheck(ByVal orderID As Integer) As OrderStatusCode
        Assert.True(OrderServices.EvaluateOrderCompleteStatus(orderID))
        Return OrderServices.GetExistingOrder(orderID).StatusCode
    End Function

    ''' <summary>
    ''' The order numbers with the prefix in the search's rows, in their order.
    ''' </summary>
    Private Shared Function Numbers(ByVal dt As DataTable, Optional ByVal prefix As String = "OR-") As String
        ' Searches return every order in range in the shared database, so only numbers with the
        ' prefix are kept, in the order the search returned them.
        Dim found As New List(Of String)
        For Each r As DataRow In dt.Rows
            If CStr(r("OrderNumber")).StartsWith(prefix) Then found.Add(CStr(r("OrderNumber")))
        Next
        Return String.Join(" ", found)
    End Function

    <Fact>
    Public Sub PaymentStatusIsPaidOnlyWhileReceivedLessRefundedCoversTheGrandTotal()
        ' Worked numbers against the $30 total: 29.99 is short, 29.99 + 0.01 = 30 is paid, a 5
        ' refund leaves 25 and unpaid again, and a further authorization-only record gives
        ' Authorized.
        Dim id As Integer = OrdersAdminTests.NewOrder("OR-PAY", Now, paymentStatus:=20)
        ' The $30 record of the payment method chosen at checkout is no money received.
        Assert.True(OrderServices.EvaluateOrderPaymentStatus(id))
        Assert.Equal(OrderPaymentStatus.Unpaid, OrderServices.GetExistingOrder(id).PaymentStatus)
        Assert.Equal(OrderPaymentStatus.Unpaid, Paid(id, 29.99D))
        Assert.Equal(OrderPaymentStatus.Paid, Paid(id, 0.01D))
        Assert.Equal(OrderPaymentStatus.Unpaid, Paid(id, 5D, PaymentRecordType.Refund))
        Assert.Equal(OrderPaymentStatus.Authorized, Paid(id, 5D, authorizationOnly:=True))
        ' An order id of 0 makes the evaluation fail and return False.
        Assert.False(OrderServices.EvaluateOrderPaymentStatus(0))
    End Sub

    <Fact>
    Public Sub ShippingStatusFollowsShippedQuantitiesAndAnOrderInProcessCompletesOncePaidAndShipped()
        Dim id As Integer = OrdersAdminTests.NewOrder("OR-SHIP", Now)
        OrdersAdminTests.AddLine(id, "OA-LAMP", "Lamp", 1, 8D)
        OrdersAdminTests.AddLine(id, "OR-EBOOK", "E-book", 1, 4D, nonShipping:=True)
        ' The order carries a kite line from NewOrder, plus the lamp and a non-shipping e-book;
        ' some shipped but not all gives PartiallyShipped, and 2 kites with 1 of each other line
        ' gives Shipped.
        Assert.Equal(OrderShippingStatus.Unshipped, Shipped(id, 0, 0))
        Assert.Equal(OrderShippingStatus.PartiallyShipped, Shipped(id, 1, 0))
        Assert.Equal(OrderShippingStatus.Shipped, Shipped(id, 2, 1))
        ' Being shipped is not enough while the order is unpaid; once payment is marked Paid, the
        ' complete check moves it to Completed.
        Assert.Equal(OrderStatusCode.InProcess, StatusAfterCompleteCheck(id))
        OrderServices.UpdateOrderPaymentStatus(id, OrderPaymentStatus.Paid)
        Assert.Equal(OrderStatusCode.Completed, StatusAfterCompleteCheck(id))

        Dim held As Integer = OrdersAdminTests.NewOrder("OR-HELD", Now, OrderStatusCode.OnHold, OrderPaymentStatus.Paid)
        Db.Execute("UPDATE bvc_LineItem SET NonShipping = 1 WHERE OrderID = @p0", held)
        ' With every line non-shipping, the status is NothingToShip; the paid order still stays
        ' OnHold until it is put back in process, and then it completes.
        Assert.Equal(OrderShippingStatus.NothingToShip, Shipped(held, 0, 0))
        Assert.Equal(OrderStatusCode.OnHold, StatusAfterCompleteCheck(held))
        OrderServices.UpdateOrderStatus(held, OrderStatusCode.InProcess)
        Assert.Equal(OrderStatusCode.Completed, StatusAfterCompleteCheck(held))
    End Sub

    <Fact>
    Public Sub ManagerModesListOrdersByTheirStatusesNewestFirst()
        Dim placed As DateTime = Now.AddMinutes(-1)
        ' Each row holds order number, status code, payment status, shipping status and on-hold
        ' flag, passed straight to NewOrder and the UPDATE below.
        Dim orders(,) As Object = {{"OR-M1", 1, 0, 1, 0}, {"OR-M2", 5, 0, 1, 0}, {"OR-M3", 1, 10, 1, 0}, {"OR-M4", 1, 20, 2, 0},
                                   {"OR-M5", 1, 30, 1, 0}, {"OR-M6", 1, 20, 3, 1}, {"OR-M7", 4, 20, 3, 0}}
        For i As Integer = 0 To orders.GetLength(0) - 1
            ' Each order is placed one second after the one before, so newest-first lists them
            ' from M7 back to M1.
            Dim id As Integer = OrdersAdminTests.NewOrder(CStr(orders(i, 0)), placed.AddSeconds(i), CInt(orders(i, 1)), CInt(orders(i, 2)))
            Db.Execute("UPDATE bvc_Order SET ShippingStatus = @p1, OnHold = @p2 WHERE ID = @p0", id, orders(i, 3), orders(i, 4))
        Next
        Dim found As Func(Of OrderSearchMode, String) = Function(mode) Numbers(OrderServices.OrderHistory.OrderManagerSearch2(mode, OrderSearchDateRange.Today))
        Assert.Equal("OR-M7 OR-M6 OR-M5 OR-M4 OR-M3 OR-M2 OR-M1", found(OrderSearchMode.All))
        Assert.Equal("OR-M3 OR-M1", found(OrderSearchMode.UnpaidOrders))
        Assert.Equal("OR-M4", found(OrderSearchMode.UnShippedOrders))
        Assert.Equal("OR-M6", found(OrderSearchMode.OnHoldOrders))
        Assert.Equal("OR-M5", found(OrderSearchMode.ProblemOrders))
        Assert.Equal("OR-M7", found(OrderSearchMode.CompleteOrders))
        ' FindUnpaidOrders gives the same orders as the UnpaidOrders mode.
        Assert.Equal("OR-M3 OR-M1", Numbers(OrderServices.FindUnpaidOrders()))
    End Sub

    <Fact>
    Public Sub DateRangesHoldTheirFirstAndLastSecond()
        Dim startDate, endDate As Date
        OrderServices.OrderHistory.SetDateRangeFromCurrentTime(startDate, endDate, OrderSearchDateRange.Yesterday)
        ' Yesterday runs from midnight yesterday to the last second before midnight today, so an
        ' order at midnight belongs to today and one a second earlier to yesterday.
        Assert.Equal(Date.Today.AddDays(-1), startDate)
        Assert.Equal(Date.Today.AddSeconds(-1), endDate)
        OrdersAdminTests.NewOrder("OR-D1", Date.Today)
        OrdersAdminTests.NewOrder("OR-D0", Date.Today.AddSeconds(-1))
        Assert.Equal("OR-D1", Numbers(OrderServices.OrderHistory.OrderManagerSearch2(OrderSearchMode.All, OrderSearchDateRange.Today)))
        Assert.Equal("OR-D0", Numbers(OrderServices.OrderHistory.OrderManagerSearch2(OrderSearchMode.All, OrderSearchDateRange.Yesterday)))
        Assert.Equal("OR-D1 OR-D0", Numbers(OrderServices.OrderHistory.OrderManagerSearch2(OrderSearchMode.All, OrderSearchDateRange.All)))
        ' The keyword is matched in lower case, and a range whose start and end are the same
        ' second still includes an order placed at that second.
        Assert.Equal("OR-D0", Numbers(OrderServices.OrderHistory.PowerSearch("or-d", -1, -1, Date.Today.AddSeconds(-1), Date.Today.AddSeconds(-1))))
        ' Any time during a day finds that day's orders; here 15:00 finds the order placed at
        ' midnight.
        Assert.Equal("OR-D1", Numbers(OrderServices.OrderHistory.FindOrdersForDay(Date.Today.AddHours(15))))
    End Sub

    <Fact>
    Public Sub CouponAffiliateAndUserFindTheirPlacedOrdersAndTotalsLeaveCancelledOnesOut()
        Const Affiliate As Integer = 97531
        Const User As Integer = 97531
        Dim early As Integer = OrdersAdminTests.NewOrder("OR-C1", Now.AddDays(-3))
        ' The cancelled order and the unplaced cart share the coupon, affiliate and user of the
        ' early order, so each search shows what it leaves out.
        Dim cancelled As Integer = OrdersAdminTests.NewOrder("OR-C2", Now, OrderStatusCode.Cancelled)
        Dim cart As Integer = OrdersAdminTests.NewOrder("OR-C3", Now)
        Db.Execute("UPDATE bvc_Order SET IsPlaced = 0 WHERE ID = @p0", cart)
        For Each id As Integer In New Integer() {early, cancelled, cart}
            OrderServices.AddCouponToOrder("orsave", id)
            Db.Execute("UPDATE bvc_Order SET AffiliateID = @p1, UserID = @p2 WHERE ID = @p0", id, Affiliate, User)
        Next
        Assert.Equal("OR-C2 OR-C1", Numbers(OrderServices.OrderHistory.FindOrdersByCoupon(" OrSave ")))
        Assert.Equal(30.0, OrderServices.OrderHistory.OrderTotalByCoupon("ORSAVE"))
        Assert.Equal("OR-C1", Numbers(OrderServices.OrderHistory.FindOrdersByAffiliate(Affiliate, "", "", "")))
        ' A start and end date on the same day still find the order placed during that day; a
        ' start one day later finds nothing.
        Assert.Equal("OR-C1", Numbers(OrderServices.OrderHistory.FindOrdersByAffiliate(Affiliate, "", Now.AddDays(-3).ToShortDateString, Now.AddDays(-3).ToShortDateString)))
        Assert.Equal("", Numbers(OrderServices.OrderHistory.FindOrdersByAffiliate(Affiliate, "", Now.AddDays(-2).ToShortDateString, "")))
        ' The user's orders include the cancelled one but not the unplaced cart.
        Assert.Equal("OR-C2 OR-C1", Numbers(OrderServices.OrderHistory.GetOrdersForUser(User)))
    End Sub

    <Fact>
    Public Sub CardTerminalIsApprovedOnlyWhenTheStandInIsToldToAndNeedsAnInstalledProcessor()
        ' The terminal loads processors from the source tree's plugin folder; the selected
        ' processor is reset to TestCardProcessor in the Finally block.
        Dim terminal As New Payment.CreditCardTerminal With {.PlugInFolder = IO.Path.Combine(TestSite.SrcPath, "plugins", "payment", "CCProcessors"),
            .Amount = 30D, .CreditCardNumber = "4111111111111111", .CreditCardType = CreditCardType.Visa}
        Try
            Assert.False(terminal.Charge())
            ' A decline leaves an empty transaction id, which is why the joined string ends with a
            ' space.
            Assert.Equal("D Declined by the test card processor. ", terminal.ResponseCode & " " & terminal.ResponseMessage & " " & terminal.ResponseTransactionID)
            TorriTra.IXNOTRO.Plugins.CCProcessors.TestCardProcessor.ApproveCharges = True
            Assert.True(terminal.Charge())
            Assert.Equal("A", terminal.ResponseCode)
            Assert.NotEqual("", terminal.ResponseTransactionID)
            ' With an id that matches no installed processor, Charge fails before any processor is
            ' asked.
            WebAppSettings.CCProcessorID = "OrNoSuchProcessor"
            Assert.False(terminal.Charge())
            Assert.Equal("No credit card processor is selected or installed.", terminal.ResponseMessage)
        Finally
            ' ApproveCharges and CCProcessorID are shared settings, so they are restored even when
            ' an assertion fails.
            TorriTra.IXNOTRO.Plugins.CCProcessors.TestCardProcessor.ApproveCharges = False
            WebAppSettings.CCProcessorID = "TestCardProcessor"
        End Try
    End Sub

End Class
