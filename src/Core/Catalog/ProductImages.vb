Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' The additional images of products (bvc_ProductImage); Products.GetAdditionalImagesForProduct
    ''' lists a product's images in their sort order.
    ''' </summary>
    Public Class ProductImages

        ''' <summary>
        ''' The image, or Nothing when there is no image with that ID.
        ''' </summary>
        Public Shared Function GetProductImage(ByVal imageID As Integer) As ProductImage
            Dim r As DataRow = Db.GetRow("SELECT ID, ProductID, FileName, Caption, SortOrder FROM bvc_ProductImage WHERE ID = @p0", imageID)
            If r Is Nothing Then Return Nothing
            Dim pi As New ProductImage
            pi.ID = CInt(r("ID"))
            pi.ProductID = r("ProductID") & ""
            pi.FileName = r("FileName") & ""
            pi.Caption = r("Caption") & ""
            pi.SortOrder = CInt(r("SortOrder"))
            Return pi
        End Function

        ''' <summary>
        ''' Adds the image after the product's other images and sets its ID and SortOrder.
        ''' </summary>
        Public Shared Function CreateNewProductImage(ByRef pi As ProductImage) As Boolean
            Dim last As Object = Db.Scalar("SELECT MAX(SortOrder) FROM bvc_ProductImage WHERE ProductID = @p0", pi.ProductID)
            pi.SortOrder = If(last Is Nothing, 1, CInt(last) + 1)
            pi.ID = Db.Insert("INSERT INTO bvc_ProductImage (ProductID, FileName, Caption, SortOrder) VALUES (@p0, @p1, @p2, @p3)", pi.ProductID, pi.FileName & "", pi.Caption & "", pi.SortOrder)
            Return pi.ID > 0
        End Function

        ''' <summary>
        ''' Saves the image's fields; False when there is no image with its ID.
        ''' </summary>
        Public Shared Function Update(ByRef pi As ProductImage) As Boolean
            Return Db.Execute("UPDATE bvc_ProductImage SET ProductID = @p0, FileName = @p1, Caption = @p2, SortOrder = @p3 WHERE ID = @p4", pi.ProductID, pi.FileName & "", pi.Caption & "", pi.SortOrder, pi.ID) > 0
        End Function

        ''' <summary>
        ''' Removes the image record (the picture file stays); False when there was none.
        ''' </summary>
        Public Shared Function Delete(ByVal imageID As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_ProductImage WHERE ID = @p0", imageID) > 0
        End Function

    End Class

End Namespace
