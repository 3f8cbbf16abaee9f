Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Searches of the placed orders (bvc_Order rows with IsPlaced = 1).
        ''' </summary>
        Public Class OrderHistory

            ''' <summary>
            ''' Sets startDate and endDate (both inclusive, to the second) to the range d, counted
            ''' back from now. All gives Date.MinValue to Date.MaxValue.
            ''' </summary>
            Public Shared Sub SetDateRangeFromCurrentTime(ByRef startDate As Date, ByRef endDate As Date, ByVal d As OrderSearchDateRange)
                Dim today As Date = Date.Today
                Dim weekStart As Date = today.AddDays(-CInt(today.DayOfWeek))
                Dim monthStart As New Date(today.Year, today.Month, 1)
                Dim yearStart As New Date(today.Year, 1, 1)
                endDate = today.AddDays(1)
                Select Case d
                    Case OrderSearchDateRange.Today : startDate = today
                    Case OrderSearchDateRange.Yesterday : startDate = today.AddDays(-1) : endDate = today
                    Case OrderSearchDateRange.ThisWeek : startDate = weekStart
                    Case OrderSearchDateRange.LastWeek : startDate = weekStart.AddDays(-7) : endDate = weekStart
                    Case OrderSearchDateRange.ThisMonth : startDate = monthStart
                    Case OrderSearchDateRange.LastMonth : startDate = monthStart.AddMonths(-1) : endDate = monthStart
                    Case OrderSearchDateRange.Last31Days : startDate = today.AddDays(-30)
                    Case OrderSearchDateRange.ThisYear : startDate = yearStart
                    Case OrderSearchDateRange.LastYear : startDate = yearStart.AddYears(-1) : endDate = yearStart
                    Case Else
                        startDate = Date.MinValue
                        endDate = Date.MaxValue
                        Return
                End Select
                endDate = endDate.AddSeconds(-1)
            End Sub

            ''' <summary>
            ''' The columns of the order lists below, from bvc_Order o: ID, OrderNumber, UserID,
            ''' UserName, TimeOfOrder, LastUpdated, StatusCode, PaymentStatus, ShippingStatus, OnHold,
            ''' AffiliateID, SubTotal (the lines less the order discounts), ShippingTotal (less the
            ''' shipping discounts), HandlingFee, TaxTotal, GrandTotal and the billing address's
            ''' fields, which FindOrders turns into the BillingAddress column.
            ''' </summary>
            Private Const OrderColumns As String = "o.ID, o.OrderNumber, o.UserID, o.UserName, o.OrderDate AS TimeOfOrder, o.LastUpdated, o.Status AS StatusCode, o.PaymentStatus, o.ShippingStatus, o.OnHold, o.AffiliateID, " & _
                "(SELECT COALESCE(SUM(l.Quantity * l.BasePrice), 0) FROM bvc_LineItem l WHERE l.OrderID = o.ID) - o.OrderDiscountsTotal AS SubTotal, " & _
                "GREATEST(0, o.ShippingTotal - o.ShippingDiscountsTotal) AS ShippingTotal, o.HandlingFee, o.TaxTotal, o.GrandTotal, " & _
                "o.BillFirstName, o.BillMiddleInitial, o.BillLastName, o.BillCompanyName, o.BillStreetLine1, o.BillStreetLine2, o.BillCity, o.BillStateName, o.BillStateCode, " & _
                "o.BillPostalCode, o.BillCountryName, o.BillCountryCode, o.BillPhoneNumber, o.BillFaxNumber, o.BillWebSiteURL"

            Private Shared ReadOnly BillColumns() As String = {"BillFirstName", "BillMiddleInitial", "BillLastName", "BillCompanyName", "BillStreetLine1", "BillStreetLine2", "BillCity", _
                "BillStateName", "BillStateCode", "BillPostalCode", "BillCountryName", "BillCountryCode", "BillPhoneNumber", "BillFaxNumber", "BillWebSiteURL"}

            ''' <summary>
            ''' Placed orders matching the condition (on bvc_Order o, values @p0...) in the given
            ''' order, with the columns of OrderColumns; the billing address comes as XML
            ''' (Contacts.Address.ToXml) in column BillingAddress. The table belongs to a DataSet.
            ''' </summary>
            Private Shared Function FindOrders(ByVal condition As String, ByVal orderBy As String, ByVal ParamArray args() As Object) As DataTable
                Dim dt As DataTable = Db.GetTable("SELECT " & OrderColumns & " FROM bvc_Order o WHERE o.IsPlaced = 1 AND " & condition & " ORDER BY " & orderBy, args)
                dt.Columns.Add("BillingAddress", GetType(String))
                For Each r As DataRow In dt.Rows
                    Dim a As New Contacts.Address
                    a.FirstName = r("BillFirstName") & ""
                    a.MiddleInitial = r("BillMiddleInitial") & ""
                    a.LastName = r("BillLastName") & ""
                    a.CompanyName = r("BillCompanyName") & ""
                    a.StreetLine1 = r("BillStreetLine1") & ""
                    a.StreetLine2 = r("BillStreetLine2") & ""
                    a.City = r("BillCity") & ""
                    a.StateName = r("BillStateName") & ""
                    a.StateCode = CInt(r("BillStateCode"))
                    a.PostalCode = r("BillPostalCode") & ""
                    a.CountryName = r("BillCountryName") & ""
                    a.CountryCode = r("BillCountryCode") & ""
                    a.PhoneNumber = r("BillPhoneNumber") & ""
                    a.FaxNumber = r("BillFaxNumber") & ""
                    a.WebSiteURL = r("BillWebSiteURL") & ""
                    r("BillingAddress") = a.ToXml()
                Next
                For Each c As String In BillColumns
                    dt.Columns.Remove(c)
                Next
                dt.AcceptChanges()
                Return Db.InDataSet(dt)
            End Function

            ''' <summary>
            ''' The order manager's list: placed orders of the mode, ordered within range d, newest
            ''' first, with the columns of the order lists (see OrderColumns): ID, OrderNumber,
            ''' UserID, UserName, TimeOfOrder, LastUpdated, StatusCode, PaymentStatus,
            ''' ShippingStatus, OnHold, AffiliateID, SubTotal, ShippingTotal, HandlingFee, TaxTotal,
            ''' GrandTotal and BillingAddress (XML). Cancelled and voided orders count as neither
            ''' unpaid nor unshipped; an order is on hold by its OnHold flag or status. The table
            ''' belongs to a DataSet.
            ''' </summary>
            Public Shared Function OrderManagerSearch2(ByVal mode As OrderSearchMode, ByVal d As OrderSearchDateRange) As DataTable
                Dim startDate, endDate As Date
                SetDateRangeFromCurrentTime(startDate, endDate, d)
                Dim filter As String
                Select Case mode
                    Case OrderSearchMode.CompleteOrders : filter = "o.Status = @p2"
                    Case OrderSearchMode.OnHoldOrders : filter = "(o.OnHold = 1 OR o.Status = @p3)"
                    Case OrderSearchMode.ProblemOrders : filter = "(o.Status = @p4 OR o.PaymentStatus = @p5)"
                    Case OrderSearchMode.UnpaidOrders : filter = "o.PaymentStatus IN (@p6, @p7) AND o.Status NOT IN (@p8, @p9)"
                    Case OrderSearchMode.UnShippedOrders : filter = "o.PaymentStatus = @p10 AND o.ShippingStatus IN (@p11, @p12) AND o.Status NOT IN (@p8, @p9)"
                    Case Else : filter = "1 = 1"
                End Select
                If d <> OrderSearchDateRange.All Then filter &= " AND o.OrderDate BETWEEN @p0 AND @p1"
                Return FindOrders(filter, "o.OrderDate DESC, o.ID DESC", _
                    startDate, endDate, CInt(OrderStatusCode.Completed), CInt(OrderStatusCode.OnHold), CInt(OrderStatusCode.Problem), CInt(OrderPaymentStatus.Problem), _
                    CInt(OrderPaymentStatus.Incomplete), CInt(OrderPaymentStatus.AuthorizedPendingReview), CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided), _
                    CInt(OrderPaymentStatus.Complete), CInt(OrderShippingStatus.Unshipped), CInt(OrderShippingStatus.PartiallyShipped))
            End Function

            ''' <summary>
            ''' The orders admin's search: placed orders ordered from startDate to endDate (both
            ''' inclusive) whose order number, user name, or billing or shipping name or company
            ''' holds keyword ("" for any), of order status status and payment status paymentStatus
            ''' (-1 for any), newest first; columns as OrderManagerSearch2. The table belongs to a
            ''' DataSet.
            ''' </summary>
            Public Shared Function PowerSearch(ByVal keyword As String, ByVal status As Integer, ByVal paymentStatus As Integer, ByVal startDate As Date, ByVal endDate As Date) As DataTable
                Dim filter As String = "o.OrderDate BETWEEN @p0 AND @p1"
                keyword = (keyword & "").Trim
                If keyword.Length > 0 Then
                    filter &= " AND (o.OrderNumber LIKE @p2 OR o.UserName LIKE @p2 OR o.BillFirstName LIKE @p2 OR o.BillLastName LIKE @p2 OR CONCAT(o.BillFirstName, ' ', o.BillLastName) LIKE @p2 " & _
                        "OR o.BillCompanyName LIKE @p2 OR o.ShipFirstName LIKE @p2 OR o.ShipLastName LIKE @p2 OR CONCAT(o.ShipFirstName, ' ', o.ShipLastName) LIKE @p2 OR o.ShipCompanyName LIKE @p2)"
                End If
                If status >= 0 Then filter &= " AND o.Status = @p3"
                If paymentStatus >= 0 Then filter &= " AND o.PaymentStatus = @p4"
                Return FindOrders(filter, "o.OrderDate DESC, o.ID DESC", startDate, endDate, "%" & keyword & "%", status, paymentStatus)
            End Function

            ''' <summary>
            ''' Placed orders whose order numbers run from startOrderNumber to endOrderNumber (both
            ''' inclusive), in order of their numbers; columns as OrderManagerSearch2 (ID is the
            ''' order's ID), in the DataSet's first table.
            ''' </summary>
            Public Shared Function FindOrderRange(ByVal startOrderNumber As Integer, ByVal endOrderNumber As Integer) As DataSet
                Return FindOrders("o.OrderNumber <> '' AND CAST(o.OrderNumber AS SIGNED) BETWEEN @p0 AND @p1", "CAST(o.OrderNumber AS SIGNED), o.ID", startOrderNumber, endOrderNumber).DataSet
            End Function

            ''' <summary>
            ''' Placed orders whose ID is above lastOrderID, oldest first; columns as
            ''' OrderManagerSearch2, in the DataSet's first table.
            ''' </summary>
            Public Shared Function FindOrdersAfterID(ByVal lastOrderID As Integer) As DataSet
                Return FindOrders("o.ID > @p0", "o.ID", lastOrderID).DataSet
            End Function

            ''' <summary>
            ''' Placed orders ordered on the day of startDate, oldest first; columns as
            ''' OrderManagerSearch2. The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function FindOrdersForDay(ByVal startDate As DateTime) As DataTable
                Return FindOrders("o.OrderDate >= @p0 AND o.OrderDate < @p1", "o.OrderDate, o.ID", startDate.Date, startDate.Date.AddDays(1))
            End Function

            ''' <summary>
            ''' Placed orders that used the coupon code (any case), newest first; columns as
            ''' OrderManagerSearch2. The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function FindOrdersByCoupon(ByVal couponCode As String) As DataTable
                Return FindOrders("o.ID IN (SELECT c.OrderID FROM bvc_OrderCoupon c WHERE c.CouponCode = @p0)", "o.OrderDate DESC, o.ID DESC", (couponCode & "").Trim.ToUpper)
            End Function

            ''' <summary>
            ''' The grand totals, added up, of the placed orders that used the coupon code (any case),
            ''' less cancelled and voided ones; 0 when there are none.
            ''' </summary>
            Public Shared Function OrderTotalByCoupon(ByVal couponCode As String) As Double
                Return CDbl(Db.Scalar("SELECT COALESCE(SUM(o.GrandTotal), 0) FROM bvc_Order o WHERE o.IsPlaced = 1 AND o.Status NOT IN (@p1, @p2) " & _
                    "AND o.ID IN (SELECT c.OrderID FROM bvc_OrderCoupon c WHERE c.CouponCode = @p0)", (couponCode & "").Trim.ToUpper, CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided)))
            End Function

            ''' <summary>
            ''' The placed orders credited to the affiliate, less cancelled and voided ones, ordered
            ''' from startDate to the end of the day of endDate (dates as text in the current
            ''' culture, as Date.ToShortDateString writes them; a blank date leaves that end open),
            ''' oldest first: the first records of them, all when records is 0 or blank. Columns as
            ''' OrderManagerSearch2, among them SubTotal. The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function FindOrdersByAffiliate(ByVal affiliateID As Integer, ByVal records As String, ByVal startDate As String, ByVal endDate As String) As DataTable
                Dim fromDate As Date = Date.MinValue
                Dim toDate As Date = Date.MaxValue
                Dim filter As String = "o.AffiliateID = @p0 AND o.Status NOT IN (@p1, @p2)"
                If Date.TryParse(startDate & "", fromDate) Then filter &= " AND o.OrderDate >= @p3"
                If Date.TryParse(endDate & "", toDate) Then
                    toDate = toDate.Date.AddDays(1)
                    filter &= " AND o.OrderDate < @p4"
                End If
                Dim orderBy As String = "o.OrderDate, o.ID"
                Dim limit As Integer = CInt(Val(records & ""))
                If limit > 0 Then orderBy &= " LIMIT " & limit
                Return FindOrders(filter, orderBy, affiliateID, CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided), fromDate, toDate)
            End Function

            ''' <summary>
            ''' The placed orders of the user, newest first; columns as OrderManagerSearch2. The
            ''' table belongs to a DataSet.
            ''' </summary>
            Public Shared Function GetOrdersForUser(ByVal userID As Integer) As DataTable
                Return FindOrders("o.UserID = @p0", "o.OrderDate DESC, o.ID DESC", userID)
            End Function

            ''' <summary>
            ''' The sales of a month (month 1-12 and year, as text): one row for each day with placed
            ''' orders (less cancelled and voided ones), in order of days, with columns Day (the
            ''' date), OrderCount, SubTotal, ShipTotal, HandlingTotal, TaxTotal and OrderTotal; then,
            ''' when there is any such day, a last row of the month's totals in the same columns with
            ''' Day empty. The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function GetMonthlyOrders(ByVal month As String, ByVal year As String) As DataTable
                Dim firstDay As New Date(CInt(year), CInt(month), 1)
                Dim dt As DataTable = Db.GetTable("SELECT DATE(o.OrderDate) AS Day, COUNT(*) AS OrderCount, " & _
                    "COALESCE(SUM((SELECT COALESCE(SUM(l.Quantity * l.BasePrice), 0) FROM bvc_LineItem l WHERE l.OrderID = o.ID) - o.OrderDiscountsTotal), 0) AS SubTotal, " & _
                    "COALESCE(SUM(GREATEST(0, o.ShippingTotal - o.ShippingDiscountsTotal)), 0) AS ShipTotal, COALESCE(SUM(o.HandlingFee), 0) AS HandlingTotal, " & _
                    "COALESCE(SUM(o.TaxTotal), 0) AS TaxTotal, COALESCE(SUM(o.GrandTotal), 0) AS OrderTotal " & _
                    "FROM bvc_Order o WHERE o.IsPlaced = 1 AND o.Status NOT IN (@p2, @p3) AND o.OrderDate >= @p0 AND o.OrderDate < @p1 GROUP BY DATE(o.OrderDate) ORDER BY Day", _
                    firstDay, firstDay.AddMonths(1), CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided))
                If dt.Rows.Count > 0 Then
                    Dim sums() As String = {"SubTotal", "ShipTotal", "HandlingTotal", "TaxTotal", "OrderTotal"}
                    Dim total As DataRow = dt.NewRow()
                    Dim count As Long = 0
                    For Each c As String In sums
                        total(c) = 0D
                    Next
                    For Each r As DataRow In dt.Rows
                        count += CLng(r("OrderCount"))
                        For Each c As String In sums
                            total(c) = CDec(total(c)) + CDec(r(c))
                        Next
                    Next
                    total("OrderCount") = count
                    dt.Rows.Add(total)
                End If
                Return Db.InDataSet(dt)
            End Function

        End Class

        ''' <summary>
        ''' The placed orders still to be paid (the order manager's unpaid orders, of any date),
        ''' newest first; columns as OrderHistory.OrderManagerSearch2. The table belongs to a
        ''' DataSet.
        ''' </summary>
        Public Shared Function FindUnpaidOrders() As DataTable
            Return OrderHistory.OrderManagerSearch2(OrderSearchMode.UnpaidOrders, OrderSearchDateRange.All)
        End Function

    End Class

End Namespace
