Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Discounting

Namespace TorriTra.IXNOTRO.Core.DiscountingServices

    ''' <summary>
    ''' The store's ten pricing levels (bvc_PricingLevel); a user's PricingLevel names one of
    ''' them by ID, 0 none.
    ''' </summary>
    Public Class PricingLevels

        ''' <summary>
        ''' The levels by ID: level 1 first, level 10 last.
        ''' </summary>
        Public Shared Function GetAll() As PricingLevel()
            Dim list As New ArrayList
            For Each r As DataRow In Db.GetTable("SELECT ID, PricingType, Amount FROM bvc_PricingLevel ORDER BY ID").Rows
                Dim level As New PricingLevel
                level.ID = CInt(r("ID"))
                level.PricingType = CType(CInt(r("PricingType")), SaleDiscountType)
                level.Amount = CDec(r("Amount"))
                list.Add(level)
            Next
            Return CType(list.ToArray(GetType(PricingLevel)), PricingLevel())
        End Function

        ''' <summary>
        ''' Sets the product's SitePrice to the price the level gives it, when that is lower.
        ''' </summary>
        Public Shared Sub ApplyPricingLevelToProduct(ByVal level As PricingLevel, ByRef p As Catalog.Product)
            If level Is Nothing OrElse p Is Nothing Then Exit Sub
            Dim price As Decimal = PriceAdjuster.Price(level.PricingType, level.Amount, p)
            If price < p.SitePrice Then p.SitePrice = price
        End Sub

    End Class

End Namespace
