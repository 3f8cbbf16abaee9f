Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The reports and the gift certificate pages over HTTP against the running store (gift
''' certificate settings and report, sales by month with its day report and graph, a reports
''' plug-in, top customers, top products), and the period and totals rules of the reports against
''' the test database. Each test places its own orders (numbered "RPT-...") in a month seven years
''' back and removes them, with their certificates and the user it made, when it ends.
''' </summary>
Public Class ReportsAdminTests
    Implements IDisposable

    ''' <summary>
    ''' The account created by the top customers test; Cleanup deletes it before and after every
    ''' test.
    ''' </summary>
    Private Const Customer As String = "rptcustomer@store.example"
    Private ReadOnly _b As Browser
    ''' <summary>
    ''' Seven years back keeps the test orders' March and April apart from the store's real orders,
    ''' so the report totals below are exact.
    ''' </summary>
    Private ReadOnly _year As Integer = Date.Today.Year - 7

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the constructor clears anything an aborted run
    ''' left before signing in, and Dispose clears up after the test.
    ''' </summary>
    Public Sub New()
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' One test switches Db to the test database, so Db is pointed back at the store before
        ' Cleanup deletes from it.
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    Private Shared Sub Cleanup()
        ' Certificates are found through their orders' IDs, so they must be deleted before the
        ' orders are, or nothing would match them.
        Db.Execute("DELETE FROM bvc_GiftCertificate WHERE OrderID IN (SELECT ID FROM bvc_Order WHERE OrderNumber LIKE 'RPT-%')")
        OrdersAdminTests.DeleteOrders("RPT-")
        MembershipServices.DeleteUser(Customer)
    End Sub

    ''' <summary>
    ''' Places an order in the database Db points at: of the user (0 for none), ordered at the
    ''' time, with a line of qty times the price of the product, $2 shipping, $1 tax and the grand
    ''' total these make; status In Process unless given, placed unless said. Returns its ID.
    ''' </summary>
    Private Shared Function Order(ByVal number As String, ByVal userID As Integer, ByVal placed As DateTime, ByVal productID As String, ByVal qty As Integer, ByVal price As Decimal, _
                                  Optional ByVal status As Integer = 1, Optional ByVal isPlaced As Integer = 1) As Integer
        ' OrderDate and LastUpdated both take the placed time. The grand total is the line plus
        ' shipping 2 and tax 1, so 2 units at 10 gives 23.
        Dim id As Integer = Db.Insert("INSERT INTO bvc_Order (OrderNumber, UserID, IsPlaced, OrderDate, LastUpdated, Status, ShippingTotal, TaxTotal, GrandTotal) VALUES (@p0, @p1, @p2, @p3, @p3, @p4, 2, 1, @p5)", _
            number, userID, isPlaced, placed, status, qty * price + 3)
        OrdersAdminTests.AddLine(id, productID, "Rpt " & productID, qty, price)
        Return id
    End Function

    ''' <summary>
    ''' The rows' values of the columns, a row's values joined by spaces and rows by commas: dates
    ''' as their day, amounts whole.
    ''' </summary>
    Private Shared Function Listing(ByVal dt As DataTable, ByVal ParamArray columns() As String) As String
        Dim rows As New List(Of String)
        For Each r As DataRow In dt.Rows
            Dim values As New List(Of String)
            For Each c As String In columns
                Dim v As Object = r(c)
                ' DBNull becomes empty text, which is why a totals row with no day starts with a
                ' space. Dates become their day number, and decimals are rounded to whole units.
                values.Add(If(IsDBNull(v), "", If(TypeOf v Is Date, CStr(CDate(v).Day), If(TypeOf v Is Decimal, CDec(v).ToString("0"), CStr(v)))))
            Next
            rows.Add(String.Join(" ", values))
        Next
        Return String.Join(", ", rows)
    End Function

    Private Shared Function Setting(ByVal name As String) As String
        Return TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = '" & name & "'")
    End Function

    <Fact>
    Public Sub GiftCertificateSettingsAreSaved()
        ' Keeps the three settings as they were so that Finally can post them back through the
        ' page.
        Dim before() As String = {Setting("GiftCertificatesAllowed"), Setting("GiftCertificatesMinimum"), Setting("GiftCertificatesMaximum")}
        _b.Get("BVAdmin/configuration_GiftCertificates.aspx")
        Try
            Assert.Contains("Changes Saved", _b.Post("btnSave", "chkAllowGiftCertificates", "on", "MinimumAmountField", "7.5", "MaximumAmountField", "150"))
            ' Allowed is stored as "1", and the amounts are stored as they were posted.
            Assert.Equal("1 7.5 150", Setting("GiftCertificatesAllowed") & " " & Setting("GiftCertificatesMinimum") & " " & Setting("GiftCertificatesMaximum"))
            _b.Get("BVAdmin/configuration_GiftCertificates.aspx")
            Assert.Matches("<input[^>]*value=""7.5""[^>]*name=""MinimumAmountField""", _b.Html)
        Finally
            ' The checkbox is sent as "on" only if it was set before; Nothing leaves it unticked.
            _b.Post("btnSave", "chkAllowGiftCertificates", If(before(0) = "1", "on", Nothing), "MinimumAmountField", before(1), "MaximumAmountField", before(2))
        End Try
    End Sub

    <Fact>
    Public Sub GiftCertificateReportShowsACertificateWithItsUsedAmount()
        ' A GIFTCERTIFICATE line of 25 is what makes the order generate a certificate of that
        ' amount.
        Dim id As Integer = Order("RPT-GC", 0, New Date(_year, 3, 5), "GIFTCERTIFICATE", 1, 25D)
        PaymentServices.GiftCertificates.GenerateGiftCertificatesForOrder(OrderServices.GetExistingOrder(id))
        Dim code As String = CStr(PaymentServices.GiftCertificates.SelectByOrderID(id).Rows(0)("CertificateID"))
        ' 7.50 used out of 25 leaves 17.50, which the report row must show after the 25 and the
        ' 7.50.
        PaymentServices.GiftCertificates.UpdateAmountUsed(code, 7.5D)
        ' Takes the table row containing the certificate's code. The tempered group keeps the
        ' match from starting in an earlier row.
        Dim row As String = Regex.Match(_b.Get("BVAdmin/GiftCertificates.aspx"), "<tr[^>]*>(?:(?!</tr>).)*" & code & ".*?</tr>", RegexOptions.Singleline).Value
        Assert.Matches("orders_details\.aspx\?id=" & id & """>RPT-GC<.*\$25\.00.*\$7\.50.*\$17\.50", Regex.Replace(row, "\s+", " "))
    End Sub

    <Fact>
    Public Sub SalesReportShowsTheMonthsDaysWithTotalsAndLinksEachDayToItsReport()
        ' March holds day 5 with 23 + 13 = 36 and day 12 with 40 + 3 = 43, for 79 in all. The
        ' April order must not count.
        Order("RPT-S1", 0, New Date(_year, 3, 5, 9, 0, 0), "RPT-A", 2, 10D)
        Order("RPT-S2", 0, New Date(_year, 3, 5, 17, 0, 0), "RPT-A", 1, 10D)
        Order("RPT-S3", 0, New Date(_year, 3, 12), "RPT-B", 1, 40D)
        Order("RPT-S4", 0, New Date(_year, 4, 1), "RPT-B", 1, 40D)
        _b.Get("BVAdmin/sales.aspx")
        Dim html As String = Regex.Replace(_b.Post("btnShow", "lstMonth", "3", "lstYear", CStr(_year)), "\s+", " ")
        Assert.Contains("<b>3</b> Orders Totaling <b>$79.00</b>", html)
        ' Day 5 shows 2 orders, subtotal 30, shipping 2 × 2 = 4, no discount, tax 2 and total 36.
        Assert.Matches(">2</td><td>\$30\.00</td><td>\$4\.00</td><td>\$0\.00</td><td>\$2\.00</td><td>\$36\.00</td>", html)
        ' The totals are 3 orders, 70 subtotal, 6 shipping, 3 tax and 79 overall.
        Assert.Matches(">Totals</td><td>3</td><td>\$70\.00</td><td>\$6\.00</td><td>\$0\.00</td><td>\$3\.00</td><td>\$79\.00</td>", html)
        ' The second day's link (the 12th), its text the day as the server writes dates.
        Dim link As Match = Regex.Matches(html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">([^<]*)<")(1)
        ' Redirects are not followed here, so the day report is not loaded and only the address
        ' the link leads to is checked.
        _b.FollowRedirects = False
        _b.Post(Nothing, "__EVENTTARGET", link.Groups(1).Value)
        ' The link text is the day as the server formats dates, and it must come back URL-encoded
        ' as the Date query value.
        Assert.EndsWith("reports_sales_day.aspx?Date=" & HttpUtility.UrlEncode(link.Groups(2).Value), _b.Url)
    End Sub

    <Fact>
    Public Sub DayReportListsTheDaysCountedOrdersWithTheirTotals()
        Dim d1 As Integer = Order("RPT-D1", 0, New Date(_year, 3, 5, 9, 0, 0), "RPT-A", 2, 10D)
        Dim d2 As Integer = Order("RPT-D2", 0, New Date(_year, 3, 5, 17, 0, 0), "RPT-A", 1, 10D)
        ' The status 5 order on the same day and the order on the next day must both be left out
        ' of the day's list.
        Order("RPT-D3", 0, New Date(_year, 3, 5, 12, 0, 0), "RPT-A", 9, 10D, status:=5)
        Order("RPT-D4", 0, New Date(_year, 3, 6), "RPT-A", 9, 10D)
        Dim html As String = Regex.Replace(_b.Get("BVAdmin/reports_sales_day.aspx?Date=" & _year & "-03-05"), "\s+", " ")
        Assert.Matches("orders_details\.aspx\?id=" & d1 & """>RPT-D1<.*orders_details\.aspx\?id=" & d2 & """>RPT-D2<", html)
        Assert.DoesNotContain("RPT-D3", html)
        Assert.DoesNotContain("RPT-D4", html)
        ' Only D1 (23) and D2 (13) count, making 2 orders totaling 36.
        Assert.Contains("<b>2</b> Orders Totaling <b>$36.00</b>", html)
        ' The totals row leaves the order-number cell blank as &nbsp;.
        Assert.Matches(">Totals</td><td>&nbsp;</td><td>\$30\.00</td><td>\$4\.00</td><td>\$0\.00</td><td>\$2\.00</td><td>\$36\.00</td>", html)
    End Sub

    <Fact>
    Public Sub SalesGraphAnswersAnImage()
        Order("RPT-G1", 0, New Date(_year, 3, 5), "RPT-A", 2, 10D)
        ' DateCode is the two-digit month followed by the year. A PNG starts with one non-text
        ' byte and then "PNG", so the first character is skipped.
        Assert.StartsWith("PNG", _b.Get("BVAdmin/reports_sales_graph.aspx?DateCode=03" & _year).Substring(1))
    End Sub

    <Fact>
    Public Sub ReportsPluginIsListedInTheMenuAndLoaded()
        Dim folder As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin", "Reports")
        ' Records whether the plug-in folder had to be created, so that Finally removes only what
        ' the test added.
        Dim made As Boolean = Not IO.Directory.Exists(folder)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "Rpt_Plugin_Test.ascx"), "<%@ Control %>Rpt plugin report")
        Try
            ' The menu entry's text is the control's file name with underscores shown as spaces.
            Assert.Contains("PluginReports.aspx?module=Rpt_Plugin_Test.ascx""><span>Rpt Plugin Test", _b.Get("BVAdmin/sales.aspx"))
            Assert.Contains("Rpt plugin report", _b.Get("BVAdmin/PluginReports.aspx?module=Rpt_Plugin_Test.ascx"))
        Finally
            If made Then IO.Directory.Delete(folder, True) Else IO.File.Delete(IO.Path.Combine(folder, "Rpt_Plugin_Test.ascx"))
        End Try
    End Sub

    <Fact>
    Public Sub TopCustomersListsTheBiggestSpenderOfThePeriodFirst()
        ' The account's March order totals 5 × 10 + 3 = 53, and the anonymous March order totals
        ' 13. The April order of 93 is outside the period.
        Dim u As Membership.UserAccount = MembershipServices.CreateUser(Customer, "secret1", Customer, "Rita", "Porter")
        Order("RPT-C1", u.ID, New Date(_year, 3, 5), "RPT-A", 5, 10D)
        Order("RPT-C2", 0, New Date(_year, 3, 20), "RPT-A", 1, 10D)
        Order("RPT-C3", 0, New Date(_year, 4, 2), "RPT-A", 9, 10D)
        _b.Get("BVAdmin/customers.aspx")
        Dim html As String = _b.Post("btnShow", "startDate_Month", "3", "startDate_Day", "1", "startDate_Year", CStr(_year), "endDate_Month", "3", "endDate_Day", "31", "endDate_Year", CStr(_year))
        ' The larger spender is listed first. The account appears by its login and name, while
        ' orders with user 0 are grouped as Anonymous.
        Assert.Matches("<strong>" & Regex.Escape(Customer) & "</strong><br>Rita Porter</td><td>\$53\.00</td>.*Anonymous</td><td>\$13\.00</td>", Regex.Replace(html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub TopProductsListsTheBestSellerOfThePeriodFirst()
        ' RPT-B sells one unit for 50 and RPT-A three units for 30. B ranks first, so the order is
        ' by total, not by quantity. The April sale is outside the period, leaving two products.
        Order("RPT-P1", 0, New Date(_year, 3, 5), "RPT-A", 3, 10D)
        Order("RPT-P2", 0, New Date(_year, 3, 6), "RPT-B", 1, 50D)
        Order("RPT-P3", 0, New Date(_year, 4, 6), "RPT-A", 9, 10D)
        _b.Get("BVAdmin/products.aspx")
        Dim html As String = _b.Post("btnShow", "startDate_Month", "3", "startDate_Day", "1", "startDate_Year", CStr(_year), "endDate_Month", "3", "endDate_Day", "31", "endDate_Year", CStr(_year))
        Assert.Contains("Top 2 Products", html)
        Assert.Matches("Rpt RPT-B</td><td>1</td><td>\$50\.00</td>.*Rpt RPT-A</td><td>3</td><td>\$30\.00</td>", Regex.Replace(html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub ReportsCountPlacedOrdersOfThePeriodThroughTheEndDayButNotCancelledOrVoidedOnes()
        ' Points Db at the test database; Finally deletes the orders there and points Db back at
        ' the store for the other tests.
        TestSite.UseTestDatabase()
        Try
            Order("RPT-1", 7, New Date(2021, 3, 10), "RPT-A", 1, 10D)                     ' first moment: counts
            Order("RPT-2", 7, New Date(2021, 3, 20, 23, 59, 59), "RPT-B", 2, 10D)         ' last second of the end day: counts
            Order("RPT-3", 7, New Date(2021, 3, 9, 23, 59, 59), "RPT-A", 4, 10D)          ' before the period
            Order("RPT-4", 8, New Date(2021, 3, 21), "RPT-A", 8, 10D)                     ' after the period
            Order("RPT-5", 8, New Date(2021, 3, 15), "RPT-A", 16, 10D, status:=5)         ' cancelled
            Order("RPT-6", 8, New Date(2021, 3, 15), "RPT-A", 32, 10D, status:=6)         ' voided
            Order("RPT-7", 8, New Date(2021, 3, 15), "RPT-A", 64, 10D, isPlaced:=0)       ' a cart, not placed
            ' Only RPT-1 (13) and RPT-2 (23) qualify, so user 7 has 2 orders totaling 36, and user
            ' 8 has none in range.
            Assert.Equal("7 2 36", Listing(ReportingServices.GetTopCustomers(New Date(2021, 3, 10), New Date(2021, 3, 20)), "UserID", "OrderCount", "Total"))
            ' Product totals are line amounts without shipping or tax: 2 × 10 = 20 for B and 10
            ' for A, with B first.
            Assert.Equal("RPT-B 2 20, RPT-A 1 10", Listing(ReportingServices.GetTopProducts(New Date(2021, 3, 10), New Date(2021, 3, 20)), "ProductID", "Quantity", "Total"))
            ' The month's report counts every placed March order, a day per row and the totals last.
            Assert.Equal("9 1 43, 10 1 13, 20 1 23, 21 1 83,  4 162", Listing(OrderServices.OrderHistory.GetMonthlyOrders("3", "2021"), "Day", "OrderCount", "OrderTotal"))
        Finally
            OrdersAdminTests.DeleteOrders("RPT-")
            Db.ConnectionString = TestSite.StoreConnection
        End Try
    End Sub

End Class
