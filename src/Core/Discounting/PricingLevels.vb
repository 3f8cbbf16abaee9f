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
        ''' Saves each level's PricingType and Amount over the stored level with its ID. True when
        ''' every level was found.
        ''' </summary>
        Public Shared Function Update(ByRef levels As PricingLevel()) As Boolean
            If levels Is Nothing Then Return False
            Dim result As Boolean = True
            For Each level As PricingLevel In levels
                If Db.Execute("UPDATE bvc_PricingLevel SET PricingType = @p0, Amount = @p1 WHERE ID = @p2", CInt(level.PricingType), level.Amount, level.ID) = 0 Then result = False
            Next
            Return result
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
