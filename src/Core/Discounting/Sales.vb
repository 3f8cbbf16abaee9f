Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Discounting

Namespace TorriTra.IXNOTRO.Core.DiscountingServices

    ''' <summary>
    ''' The store's sales (bvc_Sale), with the products (bvc_SaleXProduct) and categories
    ''' (bvc_SaleXCategory) that product and category sales cover.
    ''' </summary>
    Partial Public Class Sales

        ''' <summary>
        ''' The sales running now that cover the product: the store-wide ones, those that name it,
        ''' and those that name one of its categories.
        ''' </summary>
        Public Shared Function GetActiveSalesForProduct(ByVal productID As String) As Sale()
            Dim dt As DataTable = Db.GetTable("SELECT s.ID, s.SaleType, s.DiscountType, s.Amount, s.AllowSaleBelowCost, s.StartDate, s.EndDate FROM bvc_Sale s " & _
                "WHERE s.StartDate <= @p1 AND s.EndDate >= @p1 AND (s.SaleType = @p2 " & _
                "OR (s.SaleType = @p3 AND EXISTS (SELECT 1 FROM bvc_SaleXProduct x WHERE x.SaleID = s.ID AND x.ProductID = @p0)) " & _
                "OR (s.SaleType = @p4 AND EXISTS (SELECT 1 FROM bvc_SaleXCategory x JOIN bvc_ProductXCategory pc ON pc.CategoryID = x.CategoryID WHERE x.SaleID = s.ID AND pc.ProductID = @p0))) " & _
                "ORDER BY s.ID", _
                productID, DateTime.Now, CInt(SaleType.StoreWide), CInt(SaleType.Product), CInt(SaleType.Category))
            Return FromTable(dt)
        End Function

    End Class

End Namespace
