Imports System.Xml
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The membership, order, reporting, shipping and tax web methods as a SOAP client uses them,
''' over HTTP against the running store: for each group a call that writes and one that reads,
''' checked against the store's database. What the tests make is named "OSS..." (users "oss-...")
''' and removed.
''' </summary>
Public Class OrderServicesSoapTests
    Implements IDisposable

    ''' <summary>
    ''' Session token from Soap.Login, passed with every call Ask makes.
    ''' </summary>
    Private ReadOnly token As String

    Public Sub New()
        ' The web methods write to the store database, so checks and cleanup use that connection;
        ' CleanUp runs before logging in.
        Db.ConnectionString = TestSite.StoreConnection
        CleanUp()
        token = Soap.Login()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.ConnectionString = TestSite.StoreConnection
        CleanUp()
    End Sub

    Private Shared Sub CleanUp()
        OrdersAdminTests.DeleteOrders("OSS-")
        Db.Execute("DELETE o FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName LIKE 'oss-%'")
        Db.Execute("DELETE FROM bvc_User WHERE UserName LIKE 'oss-%'")
        Db.Execute("DELETE FROM bvc_ShippingMethod WHERE Name LIKE 'OSS %'")
        Db.Execute("DELETE FROM bvc_Tax WHERE PostalCode LIKE 'OSS%'")
        Db.Execute("DELETE FROM bvc_TaxClass WHERE DisplayName LIKE 'OSS %'")
    End Sub

    <Fact>
    Public Sub MembershipCreatesReadsAndDeletesAUser()
        Const name As String = "oss-soap@store.example"
        ' Ask is used here only to check that the call returns no fault; the new user is checked
        ' through the next calls.
        Ask("MembershipServices_CreateUserWithName", "username", name, "password", "secret", "email", name, "firstName", "Ossie", "lastName", "Soap")
        Assert.Equal("Ossie", Soap.Value(Ask("MembershipServices_GetUserByEmail", "email", name), "FirstName"))
        Assert.Equal("true", Result("MembershipServices_AuthenticateUser", "username", name, "password", "secret"))
        Assert.Equal("true", Result("MembershipServices_DeleteUser", "username", name))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_User WHERE UserName = @p0", name))
    End Sub

    <Fact>
    Public Sub CartIsFilledGivenAStateAndDeleted()
        ' Field reads the ID directly under the result element, not an ID of an object nested
        ' inside the new order.
        Dim id As Integer = CInt(Field(Ask("OrderServices_GetNewOrder"), "OrderServices_GetNewOrder", "ID"))
        ' The order is given an OSS- number so CleanUp removes it even if the test stops before
        ' its own delete.
        Db.Execute("UPDATE bvc_Order SET OrderNumber = 'OSS-CART' WHERE ID = @p0", id)
        Assert.Equal("true", Result("OrderServices_AddItemToCart", "itemToAdd", New Soap.Raw("<ProductID>OSS-KITE</ProductID><InventoryKey>0</InventoryKey><Qty>2</Qty><SitePrice>12.5</SitePrice>"), "orderID", id))
        Assert.Equal("true", Result("OrderServices_UpdateOrderStatus", "orderID", id, "status", "OnHold"))

        ' The order comes back with its state, lines and totals.
        Dim o As XmlDocument = Ask("OrderServices_GetExistingOrder", "orderID", id)
        Assert.Equal("OnHold", Field(o, "OrderServices_GetExistingOrder", "StatusCode"))
        ' Worked number: 2 kites at 12.5 give the 25.0000 subtotal.
        Assert.Equal("25.0000", Field(o, "OrderServices_GetExistingOrder", "SubTotal"))
        Assert.Equal("OSS-KITE", Soap.Value(o, "ProductID"))
        Assert.Equal("On Hold", Result("OrderServices_TranslateStatusCodeToString", "s", "OnHold"))

        Assert.Equal("true", Result("OrderServices_DeleteOrderByID", "orderID", id))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_LineItem WHERE OrderID = @p0", id))
    End Sub

    <Fact>
    Public Sub HistoryFindsAnOrderAndItsCoupon()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-HIST", DateTime.Now)
        ' The search is bounded to the day before through the day after today.
        Dim found As XmlDocument = Ask("OrderServices_OrderHistory_PowerSearch", "keyword", "OSS-HIST", "status", -1, "paymentStatus", -1, _
            "startDate", DateTime.Today.AddDays(-1), "endDate", DateTime.Today.AddDays(1))
        Assert.Equal(id.ToString, Soap.Value(found, "ID"))

        Assert.Equal("true", Result("OrderServices_AddCouponToOrder", "couponCode", "oss-soap", "orderID", id))
        ' The coupon was added as oss-soap, and the total is found with upper-case OSS-SOAP; the
        ' order's total is 30.
        Assert.Equal("30", Result("OrderServices_OrderHistory_OrderTotalByCoupon", "sCouponCode", "OSS-SOAP"))
        Assert.Equal("true", Result("OrderServices_RemoveCouponFromOrder", "couponCode", "oss-soap", "orderID", id))
        ' After the coupon is removed, the search returns no ID at all.
        Assert.Null(Soap.Value(Ask("OrderServices_OrderHistory_FindOrdersByCoupon", "sCouponCode", "OSS-SOAP"), "ID"))
    End Sub

    <Fact>
    Public Sub NoteIsWrittenReadAndDeleted()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-NOTE", DateTime.Now)
        Dim noteID As String = Soap.Value(Ask("OrderServices_OrderNotes_CreateNew", "n", New Soap.Raw("<OrderID>" & id & "</OrderID><Note>Call first</Note>")), "ID")
        Assert.Equal("Call first", Soap.Value(Ask("OrderServices_OrderNotes_GetNoteByID", "noteID", noteID), "Note"))
        Assert.Equal("true", Result("OrderServices_OrderNotes_Delete", "noteID", noteID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_OrderNote WHERE OrderID = @p0", id))
    End Sub

    <Fact>
    Public Sub PaymentIsRecordedReadAndDeleted()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-PAY", DateTime.Now)
        Dim paymentID As String = Soap.Value(Ask("OrderServices_OrderPayments_CreateNew", "op", New Soap.Raw("<OrderID>" & id & "</OrderID><Amount>7.5</Amount>" & _
            "<PaymentMethod>Check</PaymentMethod><PaymentType>Received</PaymentType><CheckNumber>1001</CheckNumber>")), "ID")
        Dim read As XmlDocument = Ask("OrderServices_OrderPayments_GetPaymentByID", "paymentID", paymentID)
        Assert.Equal("1001", Soap.Value(read, "CheckNumber"))
        Assert.Equal("None", Soap.Value(read, "CreditCardType"))
        Assert.Equal("true", Result("OrderServices_OrderPayments_Delete", "paymentID", paymentID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_OrderPayment WHERE ID = @p0", paymentID))
    End Sub

    <Fact>
    Public Sub LineIsAddedReadAndDeleted()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-ITEM", DateTime.Now)
        Dim itemID As String = Soap.Value(Ask("OrderServices_OrderItems_CreateNew", "oi", New Soap.Raw("<OrderID>" & id & "</OrderID><ProductID>OSS-CAP</ProductID>" & _
            "<InventoryKey>0</InventoryKey><Qty>3</Qty><SitePrice>4</SitePrice>")), "ID")
        Assert.Equal("3", Soap.Value(Ask("OrderServices_OrderItems_GetByID", "orderItemID", itemID), "Qty"))
        Assert.Equal("true", Result("OrderServices_OrderItems_Delete", "orderItemID", itemID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_LineItem WHERE ID = @p0", itemID))
    End Sub

    <Fact>
    Public Sub LineReadAndSentBackKeepsItsStoredSkuAndChoices()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-EXTRA", DateTime.Now)
        Const extra As String = "<ExtraInformation><Item Key=""Color"" Value=""Red"" /><Item Key=""BVDISPLAYSKU"" Value=""OSS-KITE-RED"" /></ExtraInformation>"
        ' NewOrder already made a line; the newest line of the order is the one given choices and
        ' a display SKU.
        Dim itemID As Integer = CInt(Value("SELECT MAX(ID) FROM bvc_LineItem WHERE OrderID = @p0", id))
        Db.Execute("UPDATE bvc_LineItem SET ExtraInformation = @p0 WHERE ID = @p1", extra, itemID)

        ' The line as a client reads it, sent back with another quantity.
        Dim line As XmlNode = Ask("OrderServices_OrderItems_GetByID", "orderItemID", itemID).SelectSingleNode("//*[local-name()='OrderServices_OrderItems_GetByIDResult']")
        ' The line is sent back exactly as read, with only Qty changed, so fields a client never
        ' edits, such as ExtraInformation, travel back with it.
        line.SelectSingleNode("*[local-name()='Qty']").InnerText = "5"
        Assert.Equal("OSS-KITE-RED", Result("OrderServices_GetDisplaySKUForItem", "oi", New Soap.Raw(line.InnerXml)))
        Assert.Equal("true", Result("OrderServices_OrderItems_Update", "oi", New Soap.Raw(line.InnerXml)))
        Assert.Equal("5", Value("SELECT Quantity FROM bvc_LineItem WHERE ID = @p0", itemID))
        ' Both sides drop the space before "/>" so only the XML content is compared, not how the
        ' serializer wrote empty elements.
        Assert.Equal(extra.Replace(" />", "/>"), Value("SELECT ExtraInformation FROM bvc_LineItem WHERE ID = @p0", itemID).Replace(" />", "/>"))
    End Sub

    <Fact>
    Public Sub OldCartsOfAUserAreCleanedUp()
        Dim userID As Integer = Db.Insert("INSERT INTO bvc_User (UserName, Email, CreationDate) VALUES ('oss-carts@store.example', 'oss-carts@store.example', NOW())")
        ' The old cart was updated a day after the current one, so GetLastCartIDForUser first
        ' returns it; once the other carts are cleaned up, only the current one is left.
        Dim old As Integer = Db.Insert("INSERT INTO bvc_Order (UserID, IsPlaced, LastUpdated) VALUES (@p0, 0, @p1)", userID, DateTime.Now.AddDays(-2))
        Dim current As Integer = Db.Insert("INSERT INTO bvc_Order (UserID, IsPlaced, LastUpdated) VALUES (@p0, 0, @p1)", userID, DateTime.Now.AddDays(-3))
        Assert.Equal(old.ToString, Result("OrderServices_GetLastCartIDForUser", "userID", userID))
        Ask("OrderServices_OrderCleanUp_CleanUpOldCartsForUserByUserID", "userID", userID, "CurrentCartID", current)
        Assert.Equal(current.ToString, Result("OrderServices_GetLastCartIDForUser", "userID", userID))
    End Sub

    <Fact>
    Public Sub ReportsCountThePlacedOrdersOfThePeriod()
        Dim day As New DateTime(2001, 2, 3)
        ' Start and end are both the same midnight, yet an order placed at 10 o'clock is counted,
        ' so the end date covers that whole day.
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-REP", day.AddHours(10))
        Dim customers As XmlDocument = Ask("ReportingServices_GetTopCustomers", "startDate", day, "endDate", day)
        Assert.Equal("ada@example.com", Soap.Value(customers, "UserName"))
        Assert.Equal("30.0000", Soap.Value(customers, "Total"))
        Assert.Equal("OA-KITE", Soap.Value(Ask("ReportingServices_GetTopProducts", "startDate", day, "endDate", day), "ProductID"))

        ' A cancelled order no longer counts.
        Assert.Equal("true", Result("OrderServices_UpdateOrderStatus", "orderID", id, "status", "Cancelled"))
        ' After the order is cancelled, the period has no top product left.
        Assert.Null(Soap.Value(Ask("ReportingServices_GetTopProducts", "startDate", day, "endDate", day), "ProductID"))
    End Sub

    <Fact>
    Public Sub ShippingMethodIsListedAndAppliedToAnOrder()
        Dim methodID As Integer = Db.Insert("INSERT INTO bvc_ShippingMethod (Name, Type) VALUES ('OSS Courier', 1)")
        Assert.Contains("OSS Courier", Result("ShippingServices_GetAllShippingMethodsByCountry", "countryCode", "US"))

        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-SHIP", DateTime.Now)
        ' The order and the method are sent as raw XML holding only the fields these calls need.
        Assert.Equal("true", Result("ShippingServices_ApplyAvailableShippingMethodToOrder", "o", New Soap.Raw("<ID>" & id & "</ID>"), _
            "am", New Soap.Raw("<ServiceCode>" & methodID & "</ServiceCode><DisplayName>OSS Courier</DisplayName><Cost>9.5</Cost>")))
        Assert.Equal("OSS Courier", Value("SELECT ShippingMethodName FROM bvc_Order WHERE ID = @p0", id))
        ' The 9.5 cost is checked as shipping plus handling together, so the test does not depend
        ' on how it is split between the two.
        Assert.Equal("9.5000", Value("SELECT ShippingTotal + HandlingFee FROM bvc_Order WHERE ID = @p0", id))
    End Sub

    <Fact>
    Public Sub PackageIsAddedReadAndDeleted()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-PACK", DateTime.Now)
        Dim packageID As String = Soap.Value(Ask("ShippingServices_Packages_AddPackageToOrder", "orderID", id, _
            "p", New Soap.Raw("<OrderID>" & id & "</OrderID><ShippingMethodName>OSS Box</ShippingMethodName>")), "ID")
        Assert.Equal("OSS Box", Soap.Value(Ask("ShippingServices_Packages_GetPackageByID", "packageID", packageID), "ShippingMethodName"))
        Assert.Equal("true", Result("ShippingServices_Packages_Delete", "packageID", packageID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_OrderPackage WHERE ID = @p0", packageID))
    End Sub

    <Fact>
    Public Sub TrackingNumberIsStoredAndShown()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-TRACK", DateTime.Now)
        ' The package made from the order is stored with the tracking number it is given.
        Dim stored As XmlDocument = Ask("ShippingServices_Packages_Update", "p", New Soap.Raw("<ID>" & -id & "</ID><OrderID>" & id & "</OrderID><TrackingNumber>1ZOSS</TrackingNumber>"))
        Assert.Equal("1ZOSS", Value("SELECT TrackingNumber FROM bvc_OrderPackage WHERE ID = @p0", Soap.Value(stored, "ID")))
        ' For this shipping type the tracking number comes back unchanged instead of as a link.
        Assert.Equal("1ZOSS", Result("ShippingServices_GenerateTrackingLink", "trackingNumber", "1ZOSS", "shipBy", "ByTotalWeight"))
    End Sub

    <Fact>
    Public Sub CarrierPackageGetsItsTrackingLinkAndTypeName()
        Dim id As Integer = OrdersAdminTests.NewOrder("OSS-UPS", DateTime.Now)
        Dim packageID As String = Soap.Value(Ask("ShippingServices_Packages_AddPackageToOrder", "orderID", id, _
            "p", New Soap.Raw("<OrderID>" & id & "</OrderID><TrackingNumber>1ZOSS9</TrackingNumber><ShippingType>UPSNextDayAir</ShippingType>")), "ID")
        Dim shipBy As String = Soap.Value(Ask("ShippingServices_Packages_GetPackageByID", "packageID", packageID), "ShippingType")
        ' The returned link text still has its ampersand escaped as &amp;.
        Assert.Contains("Track.aspx?Type=2&amp;Number=1ZOSS9", Result("ShippingServices_GenerateTrackingLink", "trackingNumber", "1ZOSS9", "shipBy", shipBy))
        Assert.Contains("UPS", Result("ShippingServices_GetShippingMethodTypeName", "s", shipBy))
    End Sub

    <Fact>
    Public Sub TaxClassAndTaxAreListedAndDeleted()
        Dim classID As String = Soap.Value(Ask("TaxServices_TaxClasses_CreateNewTaxClass", "taxName", "OSS Books"), "ID")
        Assert.Contains("OSS Books", Result("TaxServices_TaxClasses_ListTaxClasses"))
        ' The tax row is inserted directly in the database under the new class, and is deleted
        ' through the web method before the class is.
        Dim taxID As Integer = Db.Insert("INSERT INTO bvc_Tax (CountryCode, RegionID, PostalCode, TaxClass, Rate) VALUES ('US', 0, 'OSS1', @p0, 7.25)", classID)
        Assert.Contains("OSS1", Result("TaxServices_ListTaxes"))

        Assert.Equal("true", Result("TaxServices_DeleteTax", "id", taxID))
        Assert.Equal("true", Result("TaxServices_TaxClasses_DeleteTaxClass", "id", classID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_Tax WHERE ID = @p0", taxID))
        Assert.Equal("0", Value("SELECT COUNT(*) FROM bvc_TaxClass WHERE ID = @p0", classID))
    End Sub

    ''' <summary>Calls the method with the admin's token; the answer must be neither a fault nor a refusal.</summary>
    Private Function Ask(ByVal method As String, ByVal ParamArray nameValues() As Object) As XmlDocument
        ' Every call must come back with no SOAP fault and without the token being refused, so a
        ' failing call stops the test here rather than at a later check.
        Dim doc As XmlDocument = Soap.Call(method, token, nameValues)
        Assert.Null(Soap.Value(doc, "faultstring"))
        Assert.False(Soap.TokenRejected(doc))
        Return doc
    End Function

    Private Function Result(ByVal method As String, ByVal ParamArray nameValues() As Object) As String
        ' Soap.Result pulls the method's single result value out of the answer as text.
        Return Soap.Result(Ask(method, nameValues), method)
    End Function

    ''' <summary>A field of the object the method returned (not of the objects inside it).</summary>
    Private Shared Function Field(ByVal doc As XmlDocument, ByVal method As String, ByVal name As String) As String
        ' Elements are matched by local-name so namespaces do not matter; if the element is
        ' missing, SelectSingleNode gives Nothing and reading InnerText throws.
        Return doc.SelectSingleNode("//*[local-name()='" & method & "Result']/*[local-name()='" & name & "']").InnerText
    End Function

    Private Shared Function Value(ByVal sql As String, ByVal ParamArray args() As Object) As String
        Dim v As Object = Db.Scalar(sql, args)
        ' Unlike the MarketingAdminTests helper, a DBNull is also turned into Nothing here, so a
        ' NULL column and a missing row read the same.
        Return If(v Is Nothing OrElse IsDBNull(v), Nothing, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function

End Class
