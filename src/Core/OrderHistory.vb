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
            ''' The order manager's list: placed orders of the mode, ordered within range d, newest
            ''' first. Columns: ID, OrderNumber, UserID, TimeOfOrder, LastUpdated, StatusCode,
            ''' PaymentStatus, ShippingStatus, OnHold, GrandTotal. Cancelled and voided orders count
            ''' as neither unpaid nor unshipped; an order is on hold by its OnHold flag or status.
            ''' The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function OrderManagerSearch2(ByVal mode As OrderSearchMode, ByVal d As OrderSearchDateRange) As DataTable
                Dim startDate, endDate As Date
                SetDateRangeFromCurrentTime(startDate, endDate, d)
                Dim filter As String
                Select Case mode
                    Case OrderSearchMode.CompleteOrders : filter = "Status = @p2"
                    Case OrderSearchMode.OnHoldOrders : filter = "(OnHold = 1 OR Status = @p3)"
                    Case OrderSearchMode.ProblemOrders : filter = "(Status = @p4 OR PaymentStatus = @p5)"
                    Case OrderSearchMode.UnpaidOrders : filter = "PaymentStatus IN (@p6, @p7) AND Status NOT IN (@p8, @p9)"
                    Case OrderSearchMode.UnShippedOrders : filter = "PaymentStatus = @p10 AND ShippingStatus IN (@p11, @p12) AND Status NOT IN (@p8, @p9)"
                    Case Else : filter = "1 = 1"
                End Select
                If d <> OrderSearchDateRange.All Then filter &= " AND OrderDate BETWEEN @p0 AND @p1"
                Return Db.InDataSet(Db.GetTable("SELECT ID, OrderNumber, UserID, OrderDate AS TimeOfOrder, LastUpdated, Status AS StatusCode, PaymentStatus, ShippingStatus, OnHold, GrandTotal FROM bvc_Order WHERE IsPlaced = 1 AND " & filter & " ORDER BY OrderDate DESC, ID DESC", _
                    startDate, endDate, CInt(OrderStatusCode.Completed), CInt(OrderStatusCode.OnHold), CInt(OrderStatusCode.Problem), CInt(OrderPaymentStatus.Problem), _
                    CInt(OrderPaymentStatus.Incomplete), CInt(OrderPaymentStatus.AuthorizedPendingReview), CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided), _
                    CInt(OrderPaymentStatus.Complete), CInt(OrderShippingStatus.Unshipped), CInt(OrderShippingStatus.PartiallyShipped)))
            End Function

        End Class

    End Class

End Namespace
