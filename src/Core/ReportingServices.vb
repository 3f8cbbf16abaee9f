Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The admin's reports of the placed orders over a period. An order counts when it is placed
    ''' (bvc_Order.IsPlaced = 1), is neither cancelled nor voided, and was ordered from startDate up
    ''' to the end of the day of endDate (before endDate plus one day).
    ''' </summary>
    Public Class ReportingServices

        Private Const CountedOrders As String = "o.IsPlaced = 1 AND o.Status NOT IN (@p2, @p3) AND o.OrderDate >= @p0 AND o.OrderDate < @p1"

        ''' <summary>
        ''' The customers who ordered in the period, the largest spender first: one row per user
        ''' (UserID 0 gathers the orders of no user), with columns UserID, UserName, OrderCount and
        ''' Total (their grand totals added up). The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetTopCustomers(ByVal startDate As Date, ByVal endDate As Date) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT o.UserID, MAX(o.UserName) AS UserName, COUNT(*) AS OrderCount, SUM(o.GrandTotal) AS Total " & _
                "FROM bvc_Order o WHERE " & CountedOrders & " GROUP BY o.UserID ORDER BY Total DESC, o.UserID", _
                startDate, endDate.AddDays(1), CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided)))
        End Function

        ''' <summary>
        ''' The products sold in the period, the best seller (by amount) first: one row per product
        ''' with columns ProductID, SKU, ProductName (the line's name when the product is gone),
        ''' Quantity (units sold) and Total (quantity times unit price, added up). The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function GetTopProducts(ByVal startDate As Date, ByVal endDate As Date) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT l.ProductID, COALESCE(MAX(p.SKU), '') AS SKU, COALESCE(MAX(p.ProductName), MAX(l.DisplayName)) AS ProductName, " & _
                "SUM(l.Quantity) AS Quantity, SUM(l.Quantity * l.BasePrice) AS Total " & _
                "FROM bvc_LineItem l JOIN bvc_Order o ON o.ID = l.OrderID LEFT JOIN bvc_Product p ON p.ID = l.ProductID " & _
                "WHERE " & CountedOrders & " GROUP BY l.ProductID ORDER BY Total DESC, Quantity DESC, l.ProductID", _
                startDate, endDate.AddDays(1), CInt(OrderStatusCode.Cancelled), CInt(OrderStatusCode.Voided)))
        End Function

    End Class

End Namespace
