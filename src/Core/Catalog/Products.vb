Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    Public Class Products

        ''' <summary>
        ''' The product, or Nothing when there is no product with that ID.
        ''' </summary>
        Public Shared Function GetProduct(ByVal productID As String) As Product
            Dim r As DataRow = Db.GetRow("SELECT ID, ProductName, SitePrice, ImageFileSmall FROM bvc_Product WHERE ID = @p0", productID)
            If r Is Nothing Then Return Nothing
            Dim p As New Product
            p.ID = r("ID") & ""
            p.ProductName = r("ProductName") & ""
            p.SitePrice = CDec(r("SitePrice"))
            p.ImageFileSmall = r("ImageFileSmall") & ""
            Return p
        End Function

    End Class

End Namespace
