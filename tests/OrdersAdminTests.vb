Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The orders admin over HTTP against the running store: the order manager and the order search,
''' order details and editing, receiving payments, shipping, the unpaid list, the print pages and
''' the orders plug-in page. Each test places its own orders (numbered "OA-...") and removes them,
''' with the product and shipping method it made, when it ends.
''' </summary>
Public Class OrdersAdminTests
    Implements IDisposable

    ''' <summary>
    ''' The admin browser every test drives, signed in once per test; RowBox and Listed read its
    ''' current Html, so they always see the page the latest Get or Post returned.
    ''' </summary>
    Private ReadOnly _b As Browser

    ''' <summary>
    ''' Db is pointed at the store's database before Cleanup, so rows left by an earlier run that
    ''' ended before Dispose are removed from the data the running store reads, and only then does
    ''' the admin sign in.
    ''' </summary>
    Public Sub New()
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Db.ConnectionString is shared by every test class, so it is set again here instead of
        ' relying on the value from construction.
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    ''' <summary>
    ''' Removes the OA- orders, the OA-LAMP product the details test creates, and every shipping
    ''' method whose name matches 'Oa %', such as the "Oa Ground" method that test saves.
    ''' </summary>
    Private Shared Sub Cleanup()
        DeleteOrders("OA-")
        CatalogServices.Products.Delete("OA-LAMP")
        ' Shipping methods are removed one ID at a time through ShipMethod.DeleteMethod rather
        ' than by SQL.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_ShippingMethod WHERE Name LIKE 'Oa %'").Rows
            Dim m As New Shipping.ShipMethod
            m.DeleteMethod(r("ID").ToString)
        Next
    End Sub

    ''' <summary>
    ''' Places an order in the database Db points at, as checkout leaves one: In Process (or the
    ''' status given), unpaid (or the payment status given), unshipped, billed and shipped to Ada
    ''' Lovelace, with a line of 2 "Oa Kite" (OA-KITE) at $12.50, $5.00 shipping (grand total
    ''' $30.00) and the payment-method record of a check for the whole. Returns its ID.
    ''' </summary>
    Public Shared Function NewOrder(ByVal number As String, ByVal placed As DateTime, Optional ByVal status As Integer = 1, Optional ByVal paymentStatus As Integer = 0) As Integer
        ' @p1 fills both OrderDate and LastUpdated, so the order's date is exactly the placed
        ' argument, which the date-range and paging tests depend on; ShippingStatus starts at 1
        ' and the fixed bill and ship fields are the text the details test looks for.
        Dim id As Integer = Db.Insert("INSERT INTO bvc_Order (OrderNumber, UserName, IsPlaced, OrderDate, LastUpdated, Status, PaymentStatus, ShippingStatus, Instructions, " & _
            "BillFirstName, BillLastName, BillStreetLine1, BillCity, BillPostalCode, BillCountryCode, ShipFirstName, ShipLastName, ShipStreetLine1, ShipCity, ShipPostalCode, ShipCountryCode, " & _
            "ShippingMethodName, ShippingTotal, GrandTotal) VALUES (@p0, 'ada@example.com', 1, @p1, @p1, @p2, @p3, 1, 'Leave at the door', " & _
            "'Ada', 'Lovelace', '12 Elm St', 'Springfield', '62701', 'en-US', 'Ada', 'Lovelace', '12 Elm St', 'Springfield', '62701', 'en-US', 'Ground', 5, 30)", number, placed, status, paymentStatus)
        ' 2 × $12.50 = $25.00 for the line, plus the $5 shipping, gives the 30 stored as
        ' GrandTotal.
        AddLine(id, "OA-KITE", "Oa Kite", 2, 12.5D)
        ' This seeded payment of 30 is the first row the payment test later reads back, as "8
        ' 30.0000".
        Db.Execute("INSERT INTO bvc_OrderPayment (OrderID, Amount, AuditDate, PaymentMethod, PaymentType, Note) VALUES (@p0, 30, @p1, 8, 1, '')", id, placed)
        Return id
    End Function

    ''' <summary>
    ''' Adds a line to the order; returns its ID.
    ''' </summary>
    Public Shared Function AddLine(ByVal orderID As Integer, ByVal productID As String, ByVal name As String, ByVal qty As Integer, ByVal price As Decimal, Optional ByVal nonShipping As Boolean = False) As Integer
        ' LineTotal is worked out here as qty × price, e.g. 2 × 12.5 = 25.0, not by the store; the
        ' one price fills BasePrice, SitePrice and OriginalBasePrice, weight is always 1, and
        ' nonShipping becomes 1 or 0.
        Return Db.Insert("INSERT INTO bvc_LineItem (OrderID, ProductID, DisplayName, Quantity, BasePrice, SitePrice, OriginalBasePrice, LineTotal, Weight, NonShipping, InventoryKey) " & _
            "VALUES (@p0, @p1, @p2, @p3, @p4, @p4, @p4, @p5, 1, @p6, '0')", orderID, productID, name, qty, price, qty * price, If(nonShipping, 1, 0))
    End Function

    ''' <summary>
    ''' Deletes the orders whose numbers start with the prefix, with their lines, payments,
    ''' coupons, notes and packages.
    ''' </summary>
    Public Shared Sub DeleteOrders(ByVal prefix As String)
        ' Orders are matched by order number, so orders that carry other prefixes are kept.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Order WHERE OrderNumber LIKE @p0", prefix & "%").Rows
            ' The child rows in these five tables go first, so no line, payment, coupon, note or
            ' package is left pointing at a deleted order.
            For Each t As String In New String() {"bvc_LineItem", "bvc_OrderPayment", "bvc_OrderCoupon", "bvc_OrderNote", "bvc_OrderPackage"}
                Db.Execute("DELETE FROM " & t & " WHERE OrderID = @p0", r("ID"))
            Next
            Db.Execute("DELETE FROM bvc_Order WHERE ID = @p0", r("ID"))
        Next
    End Sub

    ''' <summary>
    ''' Gives text in the invariant culture, so decimals read like "21.0000" on any machine, and
    ''' Nothing for no row or SQL NULL, which lets a test Assert.Null an empty GROUP_CONCAT.
    ''' </summary>
    Private Shared Function Value(ByVal sql As String, ByVal ParamArray args() As Object) As String
        Dim v As Object = Db.Scalar(sql, args)
        Return If(v Is Nothing OrElse IsDBNull(v), Nothing, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' The name of the check box that selects the grid row of the order with that number.
    ''' </summary>
    Private Function RowBox(ByVal number As String) As String
        ' Finds the RowSelector box whose cell is followed at once by a cell linking the number;
        ' with no match the group's Value is "", so the post then carries an empty field name.
        Return Regex.Match(_b.Html, "name=""([^""]*RowSelector)""[^>]*/></td><td><a [^>]*>" & number & "<").Groups(1).Value
    End Function

    ''' <summary>
    ''' The order numbers with the prefix that the page links to, in the order shown.
    ''' </summary>
    Private Function Listed(ByVal prefix As String) As String
        ' Collects the links in page order, which is how the tests check the grid's sort.
        Dim found As New List(Of String)
        ' Only the prefix followed by digits counts as link text, e.g. "OA-M07"; with no matches
        ' String.Join returns "", which the first listing assertion relies on.
        For Each m As Match In Regex.Matches(_b.Html, ">(" & prefix & "\d+)</a>")
            found.Add(m.Groups(1).Value)
        Next
        Return String.Join(" ", found)
    End Function

    <Fact>
    Public Sub OrderManagerListsByModeAndDateRangePagesAndMarksAndPrintsTheSelected()
        ' A year back at 9:00, so the first listing with range=0 shows none of them and the range
        ' 8 posted next shows them all.
        Dim placed As New DateTime(Now.Year - 1, 3, 10, 9, 0, 0)
        Dim ids As New Dictionary(Of String, Integer)
        For i As Integer = 1 To 11
            Dim number As String = "OA-M" & i.ToString("00")
            ' OA-M01 is the only one with status 4 and payment status 20, placed at 9:00; OA-M02
            ' to OA-M11 are unpaid and placed i hours later, e.g. OA-M11 at 20:00, so newest first
            ' they fill page one from M11 to M02 and leave M01 alone on page 2.
            ids(number) = If(i = 1, NewOrder(number, placed, 4, 20), NewOrder(number, placed.AddHours(i)))
        Next
        _b.Get("BVAdmin/Orders_Default.aspx?mode=0&range=0")
        Assert.Equal("", Listed("OA-M"))
        ' Sending the drop-down's name as __EVENTTARGET posts its change the way the page's
        ' auto-postback would.
        _b.Post(Nothing, "__EVENTTARGET", "DateRangeField", "DateRangeField", "8")
        Assert.Equal("OA-M11 OA-M10 OA-M09 OA-M08 OA-M07 OA-M06 OA-M05 OA-M04 OA-M03 OA-M02", Listed("OA-M"))
        ' The pager link "2" is found by its __doPostBack target, whose quotes may be raw or
        ' encoded as &#39;.
        _b.Post(Nothing, "__EVENTTARGET", Regex.Match(_b.Html, "__doPostBack\((?:'|&#39;)(dgOrders[^'&]*)(?:'|&#39;)[^>]*>2</a>").Groups(1).Value)
        Assert.Equal("OA-M01", Listed("OA-M"))
        ' Completed lists only OA-M01, the status-4 order; Unpaid then lists the ten others, all
        ' at payment status 0.
        _b.Post("btnCompleted")
        Assert.Equal("OA-M01", Listed("OA-M"))
        _b.Post("btnUnPaid")
        Assert.Equal(10, Listed("OA-M").Split(" "c).Length)

        ' Payment status 20 goes only to the two checked rows: M09, left unchecked, stays at 0,
        ' and the unpaid list then drops M11 and M10.
        _b.Post("btnMarkSelectedAs", RowBox("OA-M11"), "on", RowBox("OA-M10"), "on", "UpdateStatusField", "20")
        Assert.Equal("20 20 0", Value("SELECT CONCAT_WS(' ', (SELECT PaymentStatus FROM bvc_Order WHERE ID = @p0), (SELECT PaymentStatus FROM bvc_Order WHERE ID = @p1), (SELECT PaymentStatus FROM bvc_Order WHERE ID = @p2))", ids("OA-M11"), ids("OA-M10"), ids("OA-M09")))
        Assert.Equal("OA-M09 OA-M08 OA-M07 OA-M06 OA-M05 OA-M04 OA-M03 OA-M02", Listed("OA-M"))
        ' The same field with 2 changes the order's Status instead, as OA-M09's Status read back
        ' shows.
        _b.Post("btnMarkSelectedAs", RowBox("OA-M09"), "on", "UpdateStatusField", "2")
        Assert.Equal("2", Value("SELECT Status FROM bvc_Order WHERE ID = @p0", ids("OA-M09")))

        ' Print type 7002 redirects to the admin order record page with the checked IDs joined by
        ' commas, M09 first, and that page shows both numbers.
        _b.Post("btnPrint", RowBox("OA-M09"), "on", RowBox("OA-M08"), "on", "PrintTypeField", "7002")
        Assert.EndsWith("orders_printAdminOrderRecord.aspx?list=" & ids("OA-M09") & "," & ids("OA-M08"), _b.Url, StringComparison.OrdinalIgnoreCase)
        Assert.Contains(">OA-M09</span>", _b.Html)
        Assert.Contains(">OA-M08</span>", _b.Html)
    End Sub

    <Fact>
    Public Sub SearchFindsOrdersByKeywordPaymentStatusAndDaysFromAndTo()
        ' OA-F1 is placed one second before the day starts and OA-F2 right at its start with
        ' payment status 20, so a date bound or the payment filter can each pick out one.
        Dim day As New DateTime(Now.Year - 2, 5, 20)
        NewOrder("OA-F1", day.AddSeconds(-1))
        NewOrder("OA-F2", day, paymentStatus:=20)
        _b.Get("BVAdmin/AdminOrders.aspx")
        ' The keyword is typed in lower case and still finds both orders, newest first.
        _b.Post("btnShow", "KeywordField", "oa-f")
        Assert.Equal("OA-F2 OA-F1", Listed("OA-F"))
        Assert.Contains("2 orders found", _b.Html)
        _b.Post("btnShow", "lstPaymentStatus", "20")
        Assert.Equal("OA-F2", Listed("OA-F"))
        Dim previous As DateTime = day.AddDays(-1)
        ' Payment status -1 drops that filter; a range from and to the previous day holds only
        ' OA-F1, placed at 23:59:59 on that day.
        _b.Post("btnShow", "lstPaymentStatus", "-1", "DateMode", "rbDateRange", "FromDateField_Month", CStr(previous.Month), "FromDateField_Day", CStr(previous.Day), "FromDateField_Year", CStr(previous.Year),
                "ToDateField_Month", CStr(previous.Month), "ToDateField_Day", CStr(previous.Day), "ToDateField_Year", CStr(previous.Year))
        Assert.Equal("OA-F1", Listed("OA-F"))
        ' Moving both day fields to the order's own day leaves only OA-F2.
        _b.Post("btnShow", "FromDateField_Day", CStr(day.Day), "ToDateField_Day", CStr(day.Day))
        Assert.Equal("OA-F2", Listed("OA-F"))
    End Sub

    <Fact>
    Public Sub DetailsShowTheOrderTakeAndDropNotesAndChangeItsStatusAndEditAddsAndRemovesItems()
        Dim id As Integer = NewOrder("OA-D1", Now)
        ' An active $8 product with stock of 10, so the edit page can add it by SKU.
        CatalogServices.Products.CreateNewProduct(New Catalog.Product With {.ID = "OA-LAMP", .ProductName = "Oa Lamp", .SitePrice = 8D, .Status = Catalog.ProductStatus.Active, .InventoryAvailableQty = 10})
        _b.Get("BVAdmin/orders_details.aspx?id=" & id)
        ' The status words, the instructions, the address joined by <br>, the kite line and both
        ' totals all come from NewOrder's values.
        For Each shown As String In New String() {"In Process, Unpaid, Not Shipped", "Leave at the door", "Ada Lovelace<br>12 Elm St<br>Springfield 62701", "<td>OA-KITE</td><td>Oa Kite</td><td>$12.50</td><td>2</td><td>$25.00</td>",
                                                  "id=""ShippingTotalField"">$5.00<", "id=""GrandTotalField"">$30.00<"}
            Assert.Contains(shown, _b.Html)
        Next
        _b.Post("btnNewNote", "NewNoteField", "Called Ada about the kite")
        Assert.Equal("Called Ada about the kite", Value("SELECT GROUP_CONCAT(Note) FROM bvc_OrderNote WHERE OrderID = @p0", id))
        Assert.Contains("<td>Called Ada about the kite</td>", _b.Html)
        ' The note's delete button is found by its name on the current page.
        _b.Post(_b.FieldName("btnDeleteNote"))
        Assert.Null(Value("SELECT GROUP_CONCAT(Note) FROM bvc_OrderNote WHERE OrderID = @p0", id))
        Assert.DoesNotContain("<td>Called Ada about the kite</td>", _b.Html)
        ' The action 5200 posted here is what turns Status to 2, which the page shows as On Hold.
        _b.Post("ImageButton1", "ActionList", "5200")
        Assert.Equal("2", Value("SELECT Status FROM bvc_Order WHERE ID = @p0", id))
        Assert.Contains("On Hold, Unpaid, Not Shipped", _b.Html)

        ' The edit page stores the package's shipping method, so the store needs one.
        Dim ground As New Shipping.ShipMethod With {.Name = "Oa Ground", .Type = Shipping.ShippingMethodType2.FixedPrice, .Adjustment = 5D, .AdjustmentType = Shipping.ShippingMethodAdjustmentType.Fixed}
        ' Saved before the edit page opens, because adding an item stores the package's shipping
        ' method.
        ground.Save()
        _b.Get("BVAdmin/orders_edit.aspx?id=" & id)
        ' Two lamps at $8 add $16: 25 + 16 + 5 shipping = $46.
        _b.Post("ImageButton2", "NewSKUField", "OA-LAMP", "NewQtyField", "2")
        Assert.Equal("OA-KITE 2,OA-LAMP 2", Value("SELECT GROUP_CONCAT(CONCAT(ProductID, ' ', Quantity) ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0", id))
        Assert.Contains("id=""GrandTotalField"">$46.00<", _b.Html)
        ' Singleline lets .*? cross lines to the first btnDeleteItem after the kite's cell, which
        ' is the kite row's delete button.
        _b.Post(Regex.Match(_b.Html, "<td>OA-KITE</td>.*?name=""([^""]*btnDeleteItem)""", RegexOptions.Singleline).Groups(1).Value)
        Assert.Equal("OA-LAMP 2", Value("SELECT GROUP_CONCAT(CONCAT(ProductID, ' ', Quantity) ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0", id))
        ' Without the kite, 16 + 5 = 21, and Status is still the 2 set on the details page.
        Assert.Equal("21.0000 2", Value("SELECT CONCAT_WS(' ', GrandTotal, Status) FROM bvc_Order WHERE ID = @p0", id))
        ' Saving the edit form writes the new user name to the order.
        _b.Post("ImageButton1", "UsernameField", "Oa walk-in buyer")
        Assert.Equal("Oa walk-in buyer", Value("SELECT UserName FROM bvc_Order WHERE ID = @p0", id))
    End Sub

    <Fact>
    Public Sub ReceivedCashAndCheckMakeTheOrderPaidADeletedPaymentUnpaidAndTheStandInDeclinesACard()
        Dim id As Integer = NewOrder("OA-P1", Now)
        Const Status As String = "SELECT PaymentStatus FROM bvc_Order WHERE ID = @p0"
        _b.Get("BVAdmin/Orders_ReceivePayment.aspx?id=" & id)
        ' Picking action 7 through its auto-postback comes before the submit; $10 with
        ' other-payment type 9 leaves the payment status at 0.
        _b.Post(Nothing, "__EVENTTARGET", "CreditCardActionList", "CreditCardActionList", "7")
        _b.Post("btnSubmit2", "AmountField", "10", "OtherPaymentTypeField", "9")
        Assert.Equal("0", Value(Status, id))
        Assert.Contains("PAID: $10.00<br>", _b.Html)
        _b.Post(Nothing, "__EVENTTARGET", "CreditCardActionList", "CreditCardActionList", "5")
        ' Choosing action 5 and sending a $20 check with its number turns the payment status to
        ' 20; the rows then read in ID order, the seeded 30 first.
        _b.Post("btnSubmit2", "AmountField", "20", "CheckNumberField", "1042")
        Assert.Equal("20", Value(Status, id))
        Assert.Contains("Check Number: 1042<br>", _b.Html)
        Assert.Equal("8 30.0000,9 10.0000,8 20.0000", Value("SELECT GROUP_CONCAT(CONCAT(PaymentMethod, ' ', Amount) ORDER BY ID) FROM bvc_OrderPayment WHERE OrderID = @p0", id))

        ' The first delete button after the $10 payment's text belongs to that payment; once it is
        ' gone, the status is back to 0.
        _b.Post(Regex.Match(_b.Html, "PAID: \$10\.00<br>.*?name=""([^""]*btnDeletePayment)""", RegexOptions.Singleline).Groups(1).Value)
        Assert.Equal("0", Value(Status, id))
        Assert.DoesNotContain("PAID: $10.00<br>", _b.Html)

        ' Action 1 with a card number brings the decline message and adds no row, so the count
        ' stays at 2: the seeded check and the $20 check.
        _b.Post(Nothing, "__EVENTTARGET", "CreditCardActionList", "CreditCardActionList", "1")
        _b.Post("btnSubmit2", "CCCardNumberField", "4111111111111111", "CCHolderField", "Ada Lovelace")
        Assert.Contains("Transaction Failed!<br>Code:D<br>Declined by the test card processor.", _b.Html)
        Assert.Equal("2", Value("SELECT COUNT(*) FROM bvc_OrderPayment WHERE OrderID = @p0", id))
    End Sub

    <Fact>
    Public Sub ShippingStoresThePackageWithItsTrackingNumberAndShipsPartThenAll()
        Dim id As Integer = NewOrder("OA-S1", Now)
        ' A second line, so shipping can send part of one line and none of the other.
        AddLine(id, "OA-LAMP", "Oa Lamp", 1, 8D)
        _b.Get("BVAdmin/orders_ship.aspx?id=" & id)
        Dim qty As MatchCollection = Regex.Matches(_b.Html, "name=""([^""]*QuantityField)""")
        ' Ships 1 of the 2 kites and 0 lamps: QtyShipped becomes "1,0" and ShippingStatus 2, and
        ' TrackByField 0 is stored with the package as ShippingType 2206.
        _b.Post("btnSubmit", "TrackByField", "0", "TrackingNumberField", "1Z12345E0205271688", qty(0).Groups(1).Value, "1", qty(1).Groups(1).Value, "0")
        Assert.Equal("2 1,0", Value("SELECT CONCAT_WS(' ', ShippingStatus, (SELECT GROUP_CONCAT(QtyShipped ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0)) FROM bvc_Order WHERE ID = @p0", id))
        Assert.Equal("1Z12345E0205271688 2206", Value("SELECT CONCAT_WS(' ', TrackingNumber, ShippingType) FROM bvc_OrderPackage WHERE OrderID = @p0", id))
        ' A submit that posts no quantities ends with every unit shipped, "2,1", and
        ' ShippingStatus 3.
        _b.Post("btnSubmit")
        Assert.Equal("3 2,1", Value("SELECT CONCAT_WS(' ', ShippingStatus, (SELECT GROUP_CONCAT(QtyShipped ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0)) FROM bvc_Order WHERE ID = @p0", id))
        ' The details page links the stored tracking number to Track.aspx with Type=2.
        Assert.Contains("Track.aspx?Type=2&amp;Number=1Z12345E0205271688", _b.Get("BVAdmin/orders_details.aspx?id=" & id))
    End Sub

    <Fact>
    Public Sub UnpaidListShowsTheUnpaidOrderAndThePrintPagesShowOneOrTwoOrders()
        Dim unpaid As Integer = NewOrder("OA-U1", Now)
        Dim paid As Integer = NewOrder("OA-U2", Now, paymentStatus:=20)
        ' Only the order at payment status 0 is listed; OA-U2, at 20, is left off.
        _b.Get("BVAdmin/unpaid.aspx")
        Assert.Contains(">OA-U1</a>", _b.Html)
        Assert.DoesNotContain(">OA-U2</a>", _b.Html)
        ' All three print pages take a comma-joined list of IDs and show exactly the orders
        ' listed.
        For Each page As String In New String() {"orders_PrintAdminOrderRecord.aspx", "orders_printinvoice.aspx", "orders_packingslip.aspx"}
            Dim html As String = _b.Get("BVAdmin/" & page & "?list=" & unpaid)
            Assert.Contains("OA-U1</span>", html)
            Assert.Contains("Oa Kite", html)
            Assert.DoesNotContain("OA-U2</span>", html)
            html = _b.Get("BVAdmin/" & page & "?list=" & unpaid & "," & paid)
            Assert.Contains("OA-U1</span>", html)
            Assert.Contains("OA-U2</span>", html)
        Next
    End Sub

    <Fact>
    Public Sub OrdersPluginPageLoadsModulesFromItsOwnFolderOnly()
        Dim admin As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin")
        Dim folder As String = IO.Path.Combine(admin, "orders")
        ' CreateDirectory succeeds when the folder already exists; it is left in place afterwards,
        ' and only the two files are removed.
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "OaOrders.ascx"), "<%@ Control %><p>Orders plug-in here</p>")
        IO.File.WriteAllText(IO.Path.Combine(admin, "OaOutside.ascx"), "<%@ Control %><p>Outside plug-in here</p>")
        Try
            Assert.Contains("Orders plug-in here", _b.Get("BVAdmin/PluginOrders.aspx?module=OaOrders.ascx"))
            ' The "../" module name points at a control one folder up, and the page must not
            ' render its text.
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginOrders.aspx?module=../OaOutside.ascx"))
        Finally
            ' Deletion runs in Finally, so both files go even when an assertion fails.
            IO.File.Delete(IO.Path.Combine(folder, "OaOrders.ascx"))
            IO.File.Delete(IO.Path.Combine(admin, "OaOutside.ascx"))
        End Try
    End Sub

End Class
