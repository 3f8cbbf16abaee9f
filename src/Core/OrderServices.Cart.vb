Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' A new, empty cart of the user (0 for a visitor who is not signed in).
        ''' </summary>
        Friend Shared Function CreateNewCart(ByVal userID As Integer) As Orders.Order
            Dim id As Integer = Db.Insert("INSERT INTO bvc_Order (UserID, IsPlaced, LastUpdated, Status) VALUES (@p0, 0, @p1, @p2)", userID, DateTime.Now, CInt(Orders.OrderStatusCode.Shopping))
            Return GetExistingOrder(id)
        End Function

        ''' <summary>
        ''' Puts the item in the cart. A line of the same product, inventory key, description and
        ''' price takes the item's quantity on top of its own; otherwise the item becomes a new line and
        ''' gets its ID. A line without an adjusted price is charged its SitePrice. Unless inventory
        ''' or strict inventory is disabled, the quantity is taken from the product's stock (of its
        ''' inventory key when the key is not "0") while it sits in the cart.
        ''' </summary>
        Public Shared Function AddItemToCart(ByVal item As Orders.OrderItem, ByVal orderID As Integer) As Boolean
            item.OrderID = orderID
            If item.AdjustedSitePrice = 0 Then item.AdjustedSitePrice = item.SitePrice

            Dim existing As DataRow = FindSameLine(orderID, item.ProductID, item.InventoryKey, item.DisplayDescription, item.SitePrice)
            If existing IsNot Nothing Then
                Dim qty As Integer = CInt(existing("Quantity")) + item.Qty
                Db.Execute("UPDATE bvc_LineItem SET Quantity = @p0, LineTotal = @p1 WHERE ID = @p2", qty, qty * CDec(existing("BasePrice")), CInt(existing("ID")))
                item.ID = CInt(existing("ID"))
            Else
                item.ID = Db.Insert("INSERT INTO bvc_LineItem (OrderID, ProductID, Quantity, BasePrice, DisplayName, DisplayDescription, InventoryKey, OriginalBasePrice, SitePrice, SiteCost, LineTotal, LineTaxTotal, ShippingCost, Weight, Length, Width, Height, ShipSeparately, NonShipping, DropShipMode, DropShipAddressID, TaxClass, TaxExempt, MinimumQty, ImageURL, GiftWrap, GiftWrapMessage, GiftWrapAllowed, ExtraInformation) " & _
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28)", _
                    orderID, item.ProductID & "", item.Qty, item.AdjustedSitePrice, item.DisplayName & "", item.DisplayDescription & "", item.InventoryKey & "", item.OriginalBasePrice, item.SitePrice, item.SiteCost, item.LineTotal, item.LineTaxTotal, item.ShippingCost, _
                    item.Weight, item.Length, item.Width, item.Height, If(item.ShipSeparately, 1, 0), If(item.NonShipping, 1, 0), CInt(item.DropShipMode), item.DropShipAddressID, item.TaxClass, If(item.TaxExempt, 1, 0), item.MinimumQty, _
                    item.ImageURL & "", If(item.GiftWrap, 1, 0), item.GiftWrapMessage & "", If(item.GiftWrapAllowed, 1, 0), item.ExtraInformation.ToXml())
            End If

            If Not WebAppSettings.DisableInventory AndAlso Not WebAppSettings.DisableStrictInventory Then
                If item.InventoryKey <> "0" Then
                    CatalogServices.ProductInventory.AdjustProductKeyInventory(item.ProductID, item.InventoryKey, -item.Qty)
                Else
                    CatalogServices.ProductInventory.AdjustProductInventory(item.ProductID, -item.Qty)
                End If
            End If

            Db.Execute("UPDATE bvc_Order SET LastUpdated = @p0 WHERE ID = @p1", DateTime.Now, orderID)
            Return item.ID > 0
        End Function

        ''' <summary>
        ''' The order's first line (lowest ID) of the same product, inventory key, description
        ''' (matched exactly) and price (SitePrice), with its ID, Quantity and BasePrice; Nothing
        ''' when it has none.
        ''' </summary>
        Friend Shared Function FindSameLine(ByVal orderID As Integer, ByVal productID As String, ByVal inventoryKey As String, ByVal description As String, ByVal price As Decimal) As DataRow
            Return Db.GetRow("SELECT ID, Quantity, BasePrice FROM bvc_LineItem WHERE OrderID = @p0 AND ProductID = @p1 AND InventoryKey = @p2 AND COALESCE(DisplayDescription, '') = BINARY @p3 AND SitePrice = @p4 ORDER BY ID LIMIT 1", _
                orderID, productID & "", inventoryKey & "", description & "", price)
        End Function

        ''' <summary>
        ''' Merges the order's lines of the same product, inventory key, description and price (as
        ''' AddItemToCart matches them) into the first of them, which takes their summed quantity;
        ''' the others are deleted. The stock the lines hold stays as it is. o is then read again
        ''' with its merged lines. Nothing happens to an order that is not stored.
        ''' </summary>
        Public Shared Sub MergeIdenticalItems(ByRef o As Orders.Order)
            If o Is Nothing OrElse Db.Scalar("SELECT ID FROM bvc_Order WHERE ID = @p0", o.ID) Is Nothing Then Exit Sub
            For Each line As DataRow In Db.GetTable("SELECT ID, ProductID, InventoryKey, DisplayDescription, Quantity, SitePrice FROM bvc_LineItem WHERE OrderID = @p0 ORDER BY ID", o.ID).Rows
                Dim first As DataRow = FindSameLine(o.ID, line("ProductID") & "", line("InventoryKey") & "", line("DisplayDescription") & "", CDec(line("SitePrice")))
                If CInt(first("ID")) <> CInt(line("ID")) Then
                    Dim qty As Integer = CInt(first("Quantity")) + CInt(line("Quantity"))
                    Db.Execute("UPDATE bvc_LineItem SET Quantity = @p0, LineTotal = @p1 WHERE ID = @p2", qty, qty * CDec(first("BasePrice")), first("ID"))
                    Db.Execute("DELETE FROM bvc_LineItem WHERE ID = @p0", line("ID"))
                End If
            Next
            Db.Execute("UPDATE bvc_Order SET LastUpdated = @p0 WHERE ID = @p1", DateTime.Now, o.ID)
            o = GetExistingOrder(o.ID)
        End Sub

    End Class

End Namespace
