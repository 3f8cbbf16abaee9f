Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Orders and carts as the web services reach them: new and last carts, deleting by ID, the
    ''' order states, download keys, unshipped orders and merging a user's carts.
    ''' </summary>
    Partial Public Class OrderServices

        ''' <summary>
        ''' A new, empty cart, stored and belonging to no user yet.
        ''' </summary>
        Public Shared Function GetNewOrder() As Order
            Return CreateNewCart(0)
        End Function

        ''' <summary>
        ''' The ID of the user's cart (an order not placed) changed last; 0 when the user has none.
        ''' </summary>
        Public Shared Function GetLastCartIDForUser(ByVal userID As Integer) As Integer
            Dim id As Object = Db.Scalar("SELECT ID FROM bvc_Order WHERE IsPlaced = 0 AND UserID = @p0 ORDER BY LastUpdated DESC, ID DESC LIMIT 1", userID)
            If id Is Nothing Then Return 0
            Return CInt(id)
        End Function

        ''' <summary>
        ''' Deletes the order with that ID as DeleteOrder does; False when there is none.
        ''' </summary>
        Public Shared Function DeleteOrder(ByVal orderID As Integer) As Boolean
            Return DeleteOrder(GetExistingOrder(orderID))
        End Function

        ''' <summary>
        ''' The states an order can be in (OrderStatusCode), one row each in order of their
        ''' values: columns StatusCode and StatusName (as the order pages name them). The table
        ''' belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetOrderStatusCodes() As DataTable
            Dim dt As New DataTable("OrderStatusCodes")
            dt.Columns.Add("StatusCode", GetType(Integer))
            dt.Columns.Add("StatusName", GetType(String))
            dt.Rows.Add(CInt(OrderStatusCode.Shopping), "Shopping Cart")
            dt.Rows.Add(CInt(OrderStatusCode.InProcess), "In Process")
            dt.Rows.Add(CInt(OrderStatusCode.OnHold), "On Hold")
            dt.Rows.Add(CInt(OrderStatusCode.Problem), "Problem")
            dt.Rows.Add(CInt(OrderStatusCode.Completed), "Complete")
            dt.Rows.Add(CInt(OrderStatusCode.Cancelled), "Cancelled")
            dt.Rows.Add(CInt(OrderStatusCode.Voided), "Voided")
            Return Db.InDataSet(dt)
        End Function

        ''' <summary>
        ''' Gives the order's download key access to the files of the products on its lines
        ''' (CatalogServices.Files.CreateDownloadKey). The order keeps the key it has; one without
        ''' a key gets a new one, stored in bvc_Order.DownloadKey and set on o. An order with no
        ''' files to download gets no key. False when the order is not stored.
        ''' </summary>
        Public Shared Function GenerateDownloadKeysForOrder(ByRef o As Order) As Boolean
            If o Is Nothing OrElse o.ID <= 0 Then Return False
            Dim stored As Object = Db.Scalar("SELECT DownloadKey FROM bvc_Order WHERE ID = @p0", o.ID)
            If stored Is Nothing Then Return False
            Dim files As DataTable = Db.GetTable("SELECT DISTINCT f.ID FROM bvc_ProductFile f JOIN bvc_LineItem l ON l.ProductID = f.ProductID WHERE l.OrderID = @p0 ORDER BY f.ID", o.ID)
            If files.Rows.Count = 0 Then Return True
            Dim key As String = stored & ""
            If key.Length = 0 Then
                key = Guid.NewGuid().ToString("N")
                Db.Execute("UPDATE bvc_Order SET DownloadKey = @p0 WHERE ID = @p1", key, o.ID)
            End If
            For Each r As DataRow In files.Rows
                CatalogServices.Files.CreateDownloadKey(key, r("ID").ToString)
            Next
            o.DownloadKey = key
            Return True
        End Function

        ''' <summary>
        ''' The placed orders paid but not (fully) shipped (the order manager's unshipped orders, of
        ''' any date), newest first; columns as OrderHistory.OrderManagerSearch2. The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function FindUnshippedOrders() As DataTable
            Return OrderHistory.OrderManagerSearch2(OrderSearchMode.UnShippedOrders, OrderSearchDateRange.All)
        End Function

        ''' <summary>
        ''' Moves the lines of the user's other carts (orders not placed) into the order with ID
        ''' toOrderID, oldest cart first, and deletes the emptied carts. A line of the same
        ''' product, inventory key, description and price as a line of the order adds its quantity to
        ''' that line, as AddItemToCart does. The stock the lines hold stays as it is. Nothing
        ''' happens when there is no such user or order.
        ''' </summary>
        Public Shared Sub MergeCarts(ByVal username As String, ByVal toOrderID As Integer)
            Dim u As Membership.UserAccount = MembershipServices.GetUser(username)
            If u Is Nothing OrElse Db.Scalar("SELECT ID FROM bvc_Order WHERE ID = @p0", toOrderID) Is Nothing Then Exit Sub
            For Each cart As DataRow In Db.GetTable("SELECT ID FROM bvc_Order WHERE IsPlaced = 0 AND UserID = @p0 AND ID <> @p1 ORDER BY ID", u.ID, toOrderID).Rows
                For Each line As DataRow In Db.GetTable("SELECT ID, ProductID, InventoryKey, DisplayDescription, Quantity, SitePrice FROM bvc_LineItem WHERE OrderID = @p0 ORDER BY ID", cart("ID")).Rows
                    Dim same As DataRow = FindSameLine(toOrderID, line("ProductID") & "", line("InventoryKey") & "", line("DisplayDescription") & "", CDec(line("SitePrice")))
                    If same IsNot Nothing Then
                        Dim qty As Integer = CInt(same("Quantity")) + CInt(line("Quantity"))
                        Db.Execute("UPDATE bvc_LineItem SET Quantity = @p0, LineTotal = @p1 WHERE ID = @p2", qty, qty * CDec(same("BasePrice")), same("ID"))
                        Db.Execute("DELETE FROM bvc_LineItem WHERE ID = @p0", line("ID"))
                    Else
                        Db.Execute("UPDATE bvc_LineItem SET OrderID = @p0 WHERE ID = @p1", toOrderID, line("ID"))
                    End If
                Next
                DeleteOrder(CInt(cart("ID")))
            Next
            Db.Execute("UPDATE bvc_Order SET LastUpdated = @p0 WHERE ID = @p1", DateTime.Now, toOrderID)
        End Sub

    End Class

End Namespace
