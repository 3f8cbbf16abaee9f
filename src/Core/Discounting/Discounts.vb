Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Discounting

Namespace TorriTra.IXNOTRO.Core.DiscountingServices

    ''' <summary>
    ''' The store's discounts (bvc_Discount), the products that product discounts cover
    ''' (bvc_DiscountXProduct), and what they take off an order.
    ''' </summary>
    Partial Public Class Discounts

        Private Const DiscountColumns As String = "ID, ApplyTo, AmountType, Amount, StartDate, EndDate, QualifyQty, QualifyTotal, RequiresCoupon, CouponCode, MaxUsesPerCustomer, ExclusiveOffer, ShipMethodID"

        ''' <summary>
        ''' The discount whose coupon code is the code (codes are kept upper-case). When none has
        ''' it, a new discount with ID 0 stands for "not found".
        ''' </summary>
        Public Shared Function GetDiscountForCoupon(ByVal couponCode As String) As Discount
            Dim r As DataRow = Db.GetRow("SELECT " & DiscountColumns & " FROM bvc_Discount WHERE CouponCode = @p0 AND CouponCode <> '' ORDER BY ID LIMIT 1", (couponCode & "").Trim.ToUpper)
            If r Is Nothing Then Return New Discount
            Return FromRow(r)
        End Function

        ''' <summary>
        ''' Every discount, by ID.
        ''' </summary>
        Public Shared Function ListDiscounts() As Discount()
            Return FromTable(Db.GetTable("SELECT " & DiscountColumns & " FROM bvc_Discount ORDER BY ID"))
        End Function

        ''' <summary>
        ''' In how many placed orders the user used the coupon code.
        ''' </summary>
        Public Shared Function GetUseageCountForCoupon(ByVal couponCode As String, ByVal userID As Integer) As Integer
            Return CInt(Db.Scalar("SELECT COUNT(DISTINCT o.ID) FROM bvc_Order o JOIN bvc_OrderCoupon c ON c.OrderID = o.ID WHERE o.IsPlaced = 1 AND o.UserID = @p0 AND c.CouponCode = @p1", userID, (couponCode & "").Trim.ToUpper))
        End Function

        ''' <summary>
        ''' What shipping by the method (bvc_ShippingMethod.ID) costs the order once its shipping
        ''' discounts are taken off baseShipCost, one after the other; never below zero.
        ''' </summary>
        Public Shared Function CalculateDiscountsForShipping(ByVal baseShipCost As Decimal, ByVal o As Orders.Order, ByVal shipMethodID As Integer) As Decimal
            Dim cost As Decimal = baseShipCost
            If o Is Nothing Then Return cost
            For Each d As Discount In GetApplyingDiscounts(o, DiscountType.Shipping)
                If d.ShipMethodID = 0 OrElse d.ShipMethodID = shipMethodID Then
                    cost -= d.AmountOff(cost)
                End If
            Next
            Return cost
        End Function

        ''' <summary>
        ''' The discounts of the kind running now that the order may have: those needing no coupon
        ''' and those whose coupon the order holds, for which the order has enough items and value
        ''' (for product discounts: enough of the discount's products). Oldest first.
        ''' </summary>
        Friend Shared Function GetApplyingDiscounts(ByVal o As Orders.Order, ByVal applyTo As DiscountType) As Discount()
            Dim result As New ArrayList
            Dim coupons As New ArrayList
            For Each c As String In o.Coupons
                coupons.Add((c & "").Trim.ToUpper)
            Next
            Dim now As DateTime = DateTime.Now
            For Each d As Discount In FromTable(Db.GetTable("SELECT " & DiscountColumns & " FROM bvc_Discount WHERE ApplyTo = @p0 AND StartDate <= @p1 AND EndDate >= @p1 ORDER BY ID", CInt(applyTo), now))
                If d.RequiresCoupon AndAlso Not coupons.Contains(d.CouponCode.Trim.ToUpper) Then Continue For
                Dim qty As Integer = 0
                Dim total As Decimal = 0
                If applyTo = DiscountType.Product Then
                    Dim productIDs As ArrayList = GetProductIDsForDiscount(d.ID)
                    For Each item As Orders.OrderItem In o.Items
                        If productIDs.Contains(item.ProductID) Then
                            qty += item.Qty
                            total += item.Qty * item.SitePrice
                        End If
                    Next
                    If qty = 0 Then Continue For
                Else
                    For Each item As Orders.OrderItem In o.Items
                        qty += item.Qty
                        total += item.LineTotal
                    Next
                End If
                If qty >= d.QualifyQty AndAlso total >= d.QualifyTotal Then result.Add(d)
            Next
            Return CType(result.ToArray(GetType(Discount)), Discount())
        End Function

        ''' <summary>
        ''' The IDs of the products the discount covers.
        ''' </summary>
        Friend Shared Function GetProductIDsForDiscount(ByVal discountID As Integer) As ArrayList
            Dim ids As New ArrayList
            For Each r As DataRow In Db.GetTable("SELECT ProductID FROM bvc_DiscountXProduct WHERE DiscountID = @p0", discountID).Rows
                ids.Add(r("ProductID") & "")
            Next
            Return ids
        End Function

        Private Shared Function FromTable(ByVal dt As DataTable) As Discount()
            Dim list As New ArrayList
            For Each r As DataRow In dt.Rows
                list.Add(FromRow(r))
            Next
            Return CType(list.ToArray(GetType(Discount)), Discount())
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As Discount
            Dim d As New Discount
            d.ID = CInt(r("ID"))
            d.ApplyTo = CType(CInt(r("ApplyTo")), DiscountType)
            d.AmountType = CType(CInt(r("AmountType")), DiscountAmountType)
            d.Amount = CDec(r("Amount"))
            d.StartDate = CDate(r("StartDate"))
            d.EndDate = CDate(r("EndDate"))
            d.QualifyQty = CInt(r("QualifyQty"))
            d.QualifyTotal = CDec(r("QualifyTotal"))
            d.RequiresCoupon = (CInt(r("RequiresCoupon")) = 1)
            d.CouponCode = r("CouponCode") & ""
            d.MaxUsesPerCustomer = CInt(r("MaxUsesPerCustomer"))
            d.ExclusiveOffer = (CInt(r("ExclusiveOffer")) = 1)
            d.ShipMethodID = CInt(r("ShipMethodID"))
            Return d
        End Function

    End Class

End Namespace
