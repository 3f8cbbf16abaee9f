Namespace TorriTra.IXNOTRO.Core.Pipelines

    ''' <summary>
    ''' Prices the cart for what is in it and stores it with its totals. Each line's
    ''' AdjustedSitePrice starts from its SitePrice: a volume price of the product for the line's
    ''' quantity replaces the product's part of it when lower, then the product discounts the order
    ''' may have are taken off. Then the order discounts are taken off the lines' total and the
    ''' shipping discounts off the chosen method's charge, and SaveOrder adds it all up and stores
    ''' it.
    ''' </summary>
    Public Class CartPipeline

        ''' <summary>
        ''' Does nothing for Nothing.
        ''' </summary>
        Public Shared Sub Run(ByRef o As Orders.Order)
            If o Is Nothing Then Exit Sub

            For Each item As Orders.OrderItem In o.Items
                Dim price As Decimal = item.SitePrice
                Dim ds As DataSet = CatalogServices.ProductVolumeDiscounts.GetByQtyForProduct(item.Qty, item.ProductID)
                If ds.Tables(0).Rows.Count > 0 Then
                    ' The choices' price adjustments stay on top of the volume price.
                    Dim volumePrice As Decimal = CDec(ds.Tables(0).Rows(0)("Price")) + (item.SitePrice - item.OriginalBasePrice)
                    If volumePrice < price Then price = volumePrice
                End If
                If price < 0 Then price = 0
                item.AdjustedSitePrice = price
            Next

            ' Product discounts, per item, one after the other on what is left.
            For Each d As Discounting.Discount In DiscountingServices.Discounts.GetApplyingDiscounts(o, Discounting.DiscountType.Product)
                Dim productIDs As ArrayList = DiscountingServices.Discounts.GetProductIDsForDiscount(d.ID)
                For Each item As Orders.OrderItem In o.Items
                    If productIDs.Contains(item.ProductID) Then
                        item.AdjustedSitePrice -= d.AmountOff(item.AdjustedSitePrice)
                    End If
                Next
            Next

            ' Order discounts, one after the other on what is left of the lines' total.
            Dim linesTotal As Decimal = 0
            For Each item As Orders.OrderItem In o.Items
                item.LineTotal = Math.Round(item.AdjustedSitePrice * item.Qty, 2)
                linesTotal += item.LineTotal
            Next
            Dim subTotal As Decimal = linesTotal
            For Each d As Discounting.Discount In DiscountingServices.Discounts.GetApplyingDiscounts(o, Discounting.DiscountType.Order)
                subTotal -= d.AmountOff(subTotal)
            Next
            o.OrderDiscountsTotal = linesTotal - subTotal

            Dim shippingBase As Decimal = o.ShippingTotalBeforeDiscounts
            o.ShippingDiscountsTotal = shippingBase - DiscountingServices.Discounts.CalculateDiscountsForShipping(shippingBase, o, o.ShippingMethodID)

            OrderServices.SaveOrder(o)
        End Sub

    End Class

End Namespace
