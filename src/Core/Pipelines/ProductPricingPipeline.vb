Namespace TorriTra.IXNOTRO.Core.Pipelines

    ''' <summary>
    ''' Sets a product's SitePrice to the price the current shopper pays for one of it: the
    ''' signed-in shopper's pricing level first, then the lowest price any running sale gives.
    ''' Volume prices depend on the quantity bought, so they are left to the cart.
    ''' </summary>
    Public Class ProductPricingPipeline

        ''' <summary>
        ''' Does nothing for Nothing, so callers may run it before checking the product loaded.
        ''' </summary>
        Public Shared Sub Run(ByRef p As Catalog.Product)
            If p Is Nothing Then Exit Sub

            Dim u As Membership.UserAccount = SOLNOROStore.GetCurrentUser()
            If u IsNot Nothing AndAlso u.PricingLevel > 0 Then
                For Each level As Discounting.PricingLevel In DiscountingServices.PricingLevels.GetAll()
                    If level.ID = u.PricingLevel Then
                        DiscountingServices.PricingLevels.ApplyPricingLevelToProduct(level, p)
                        Exit For
                    End If
                Next
            End If

            Dim price As Decimal = p.SitePrice
            For Each s As Discounting.Sale In DiscountingServices.Sales.GetActiveSalesForProduct(p.ID)
                Dim salePrice As Decimal = s.PriceFor(p)
                If salePrice < price Then price = salePrice
            Next
            p.SitePrice = price
        End Sub

    End Class

End Namespace
