Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Volume prices of products (bvc_ProductVolumeDiscount): from Qty items on, each item costs
    ''' Price. A product's UseVolumePricing says whether it has any.
    ''' </summary>
    Public Class ProductVolumeDiscounts

        Public Shared Function CreateNew(ByVal productID As String, ByVal qty As Integer, ByVal price As Decimal) As Boolean
            Dim added As Boolean = Db.Insert("INSERT INTO bvc_ProductVolumeDiscount (ProductID, Qty, Price) VALUES (@p0, @p1, @p2)", productID, qty, price) > 0
            UpdateUseVolumePricing(productID)
            Return added
        End Function

        ''' <summary>
        ''' Sets the product's UseVolumePricing to whether it has volume prices.
        ''' </summary>
        Friend Shared Sub UpdateUseVolumePricing(ByVal productID As String)
            Db.Execute("UPDATE bvc_Product SET UseVolumePricing = IF(EXISTS(SELECT 1 FROM bvc_ProductVolumeDiscount WHERE ProductID = @p0), 1, 0) WHERE ID = @p0", productID)
        End Sub

        ''' <summary>
        ''' False when there is no volume price with that ID.
        ''' </summary>
        Public Shared Function Update(ByVal id As Integer, ByVal productID As String, ByVal qty As Integer, ByVal price As Decimal) As Boolean
            Return Db.Execute("UPDATE bvc_ProductVolumeDiscount SET ProductID = @p0, Qty = @p1, Price = @p2 WHERE ID = @p3", productID, qty, price, id) > 0
        End Function

        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Dim productID As Object = Db.Scalar("SELECT ProductID FROM bvc_ProductVolumeDiscount WHERE ID = @p0", id)
            If productID Is Nothing Then Return False
            Db.Execute("DELETE FROM bvc_ProductVolumeDiscount WHERE ID = @p0", id)
            UpdateUseVolumePricing(CStr(productID))
            Return True
        End Function

        ''' <summary>
        ''' The product's volume prices by quantity, in Tables(0). Columns: ID, ProductID, Qty,
        ''' Price.
        ''' </summary>
        Public Shared Function GetForProduct(ByVal productID As String) As DataSet
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductID, Qty, Price FROM bvc_ProductVolumeDiscount WHERE ProductID = @p0 ORDER BY Qty, ID", productID)).DataSet
        End Function

        ''' <summary>
        ''' The volume price that applies when qty items of the product are bought (the one with the
        ''' highest Qty not above qty), as the one row of Tables(0); no row when none applies.
        ''' Columns as GetForProduct.
        ''' </summary>
        Public Shared Function GetByQtyForProduct(ByVal qty As Integer, ByVal productID As String) As DataSet
            Return Db.InDataSet(Db.GetTable("SELECT ID, ProductID, Qty, Price FROM bvc_ProductVolumeDiscount WHERE ProductID = @p0 AND Qty <= @p1 ORDER BY Qty DESC, ID LIMIT 1", productID, qty)).DataSet
        End Function

    End Class

End Namespace
