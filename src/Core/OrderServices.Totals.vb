Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Works the order's totals out again (Order.Calculate) and stores the order with its
        ''' lines.
        ''' </summary>
        Public Shared Function SaveOrder(ByVal o As Orders.Order) As Boolean
            If o Is Nothing Then Return False
            o.Calculate()
            Return SaveOrderWithoutCalculation(o)
        End Function

        ''' <summary>
        ''' Stores the order as it is: its lines' quantities, prices, totals and gift wrapping, its
        ''' customer and addresses (Order.SaveCheckout), its affiliate, its shipping method and
        ''' charges, and its totals. False for an order that is not stored.
        ''' </summary>
        Public Shared Function SaveOrderWithoutCalculation(ByVal o As Orders.Order) As Boolean
            If o Is Nothing OrElse o.ID <= 0 Then Return False
            For Each item As Orders.OrderItem In o.Items
                Db.Execute("UPDATE bvc_LineItem SET Quantity = @p0, BasePrice = @p1, SitePrice = @p2, LineTotal = @p3, LineTaxTotal = @p4, GiftWrap = @p5, GiftWrapMessage = @p6 WHERE ID = @p7 AND OrderID = @p8", _
                    item.Qty, item.AdjustedSitePrice, item.SitePrice, item.LineTotal, item.LineTaxTotal, If(item.GiftWrap, 1, 0), item.GiftWrapMessage & "", item.ID, o.ID)
            Next
            o.SaveCheckout()
            SavePaymentStatus(o)
            o.SaveStatus()
            o.SavePackages()
            Return Db.Execute("UPDATE bvc_Order SET AffiliateID = @p0, ShippingMethodID = @p1, ShippingMethodName = @p2, ShippingTotal = @p3, HandlingFee = @p4, OrderDiscountsTotal = @p5, ShippingDiscountsTotal = @p6, TaxTotal = @p7, GrandTotal = @p8, LastUpdated = @p9 WHERE ID = @p10", _
                o.AffiliateID, o.ShippingMethodID, o.ShippingMethodName & "", o.ShippingTotalBeforeDiscounts, o.HandlingFee, o.OrderDiscountsTotal, o.ShippingDiscountsTotal, o.TaxTotal, o.GrandTotal, DateTime.Now, o.ID) > 0
        End Function

        ''' <summary>
        ''' Puts the coupon code (upper-case) on the order; a code already on it is not added twice.
        ''' True when the order holds the code.
        ''' </summary>
        Public Shared Function AddCouponToOrder(ByVal couponCode As String, ByVal orderID As Integer) As Boolean
            Dim code As String = (couponCode & "").Trim.ToUpper
            If code.Length = 0 OrElse orderID <= 0 Then Return False
            If Db.Scalar("SELECT ID FROM bvc_Order WHERE ID = @p0", orderID) Is Nothing Then Return False
            If Db.Scalar("SELECT ID FROM bvc_OrderCoupon WHERE OrderID = @p0 AND CouponCode = @p1", orderID, code) Is Nothing Then
                Db.Insert("INSERT INTO bvc_OrderCoupon (OrderID, CouponCode) VALUES (@p0, @p1)", orderID, code)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Takes the coupon code off the order. False when the order did not hold it.
        ''' </summary>
        Public Shared Function RemoveCouponFromOrder(ByVal couponCode As String, ByVal orderID As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_OrderCoupon WHERE OrderID = @p0 AND CouponCode = @p1", orderID, (couponCode & "").Trim.ToUpper) > 0
        End Function

        ''' <summary>
        ''' Whether the order keeps to the store's order minimums and limits (OrderMinimumQuantity,
        ''' OrderMinimumAmount, OrderLimitQuantity, OrderLimitAmount; 0 for none) by its ItemCount and
        ''' SubTotal. When it does not, message says why.
        ''' </summary>
        Public Shared Function CheckOrderMinimumsAndMaximums(ByVal o As Orders.Order, ByRef message As String) As Boolean
            Dim problems As New ArrayList
            If WebAppSettings.OrderMinimumQuantity > 0 AndAlso o.ItemCount < WebAppSettings.OrderMinimumQuantity Then
                problems.Add("Orders must contain at least " & WebAppSettings.OrderMinimumQuantity & " items.")
            End If
            If WebAppSettings.OrderMinimumAmount > 0 AndAlso o.SubTotal < WebAppSettings.OrderMinimumAmount Then
                problems.Add("Orders must total at least " & String.Format("{0:c}", WebAppSettings.OrderMinimumAmount) & ".")
            End If
            If WebAppSettings.OrderLimitQuantity > 0 AndAlso o.ItemCount > WebAppSettings.OrderLimitQuantity Then
                problems.Add("Orders may contain at most " & WebAppSettings.OrderLimitQuantity & " items.")
            End If
            If WebAppSettings.OrderLimitAmount > 0 AndAlso o.SubTotal > WebAppSettings.OrderLimitAmount Then
                problems.Add("Orders may total at most " & String.Format("{0:c}", WebAppSettings.OrderLimitAmount) & ".")
            End If
            message = String.Join("<br>", CType(problems.ToArray(GetType(String)), String()))
            Return problems.Count = 0
        End Function

        ''' <summary>
        ''' The lines of the order (bvc_LineItem), oldest first.
        ''' </summary>
        Friend Shared Function LoadLineItems(ByVal orderID As Integer) As Orders.OrderItem()
            Dim list As New ArrayList
            If orderID > 0 Then
                For Each r As DataRow In Db.GetTable("SELECT * FROM bvc_LineItem WHERE OrderID = @p0 ORDER BY ID", orderID).Rows
                    list.Add(ReadLineItem(r))
                Next
            End If
            Return CType(list.ToArray(GetType(Orders.OrderItem)), Orders.OrderItem())
        End Function

        ''' <summary>
        ''' A line from its bvc_LineItem row.
        ''' </summary>
        Friend Shared Function ReadLineItem(ByVal r As DataRow) As Orders.OrderItem
            Dim item As New Orders.OrderItem
            item.ID = CInt(r("ID"))
            item.OrderID = CInt(r("OrderID"))
            item.ProductID = r("ProductID") & ""
            item.Qty = CInt(r("Quantity"))
            item.AdjustedSitePrice = CDec(r("BasePrice"))
            item.DisplayName = r("DisplayName") & ""
            item.DisplayDescription = r("DisplayDescription") & ""
            item.InventoryKey = r("InventoryKey") & ""
            item.OriginalBasePrice = CDec(r("OriginalBasePrice"))
            item.SitePrice = CDec(r("SitePrice"))
            item.SiteCost = CDec(r("SiteCost"))
            item.LineTotal = CDec(r("LineTotal"))
            item.LineTaxTotal = CDec(r("LineTaxTotal"))
            item.ShippingCost = CDec(r("ShippingCost"))
            item.Weight = CDec(r("Weight"))
            item.Length = CDec(r("Length"))
            item.Width = CDec(r("Width"))
            item.Height = CDec(r("Height"))
            item.ShipSeparately = (CInt(r("ShipSeparately")) = 1)
            item.NonShipping = (CInt(r("NonShipping")) = 1)
            item.DropShipMode = CType(CInt(r("DropShipMode")), Catalog.ProductDropShipMode)
            item.DropShipAddressID = CInt(r("DropShipAddressID"))
            item.TaxClass = CInt(r("TaxClass"))
            item.TaxExempt = (CInt(r("TaxExempt")) = 1)
            item.MinimumQty = CInt(r("MinimumQty"))
            item.ImageURL = r("ImageURL") & ""
            item.GiftWrap = (CInt(r("GiftWrap")) = 1)
            item.GiftWrapMessage = r("GiftWrapMessage") & ""
            item.GiftWrapAllowed = (CInt(r("GiftWrapAllowed")) = 1)
            OrderItems.ReadExtraInformation(item, r("ExtraInformation") & "")
            item.QtyShipped = CInt(r("QtyShipped")) : item.PackageID = CInt(r("PackageID"))
            OrderItems.ReadStatus(item, r)
            Return item
        End Function

        Partial Public Class OrderItems

            ''' <summary>
            ''' Deletes the order line. With returnToInventory its quantity goes back to the
            ''' product's stock (of its inventory key when the key is not "0"), where the cart took
            ''' it while inventory is on. False when there is no such line.
            ''' </summary>
            Public Shared Function Delete(ByVal orderItemID As Integer, ByVal returnToInventory As Boolean) As Boolean
                Dim r As DataRow = Db.GetRow("SELECT OrderID, ProductID, InventoryKey, Quantity FROM bvc_LineItem WHERE ID = @p0", orderItemID)
                If r Is Nothing Then Return False
                Db.Execute("DELETE FROM bvc_LineItem WHERE ID = @p0", orderItemID)
                If returnToInventory AndAlso Not WebAppSettings.DisableInventory Then
                    If (r("InventoryKey") & "") <> "0" Then
                        CatalogServices.ProductInventory.AdjustProductKeyInventory(r("ProductID") & "", r("InventoryKey") & "", CInt(r("Quantity")))
                    Else
                        CatalogServices.ProductInventory.AdjustProductInventory(r("ProductID") & "", CInt(r("Quantity")))
                    End If
                End If
                Db.Execute("UPDATE bvc_Order SET LastUpdated = @p0 WHERE ID = @p1", DateTime.Now, CInt(r("OrderID")))
                Return True
            End Function

        End Class

    End Class

End Namespace
