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

        ''' <summary>
        ''' Every product, by name. Columns: ID, SKU, Name, Description (the short one), Price (the
        ''' site price), SmallImageName, InventoryStatus. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListAllProducts() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, SKU, ProductName AS Name, COALESCE(ShortDescription, '') AS Description, SitePrice AS Price, ImageFileSmall AS SmallImageName, InventoryStatus FROM bvc_Product ORDER BY ProductName, ID"))
        End Function

    End Class

End Namespace
