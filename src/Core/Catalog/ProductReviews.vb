Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Shoppers' reviews of products (bvc_ProductReview); a review shows in the store once staff
    ''' have approved it.
    ''' </summary>
    Public Class ProductReviews

        ''' <summary>
        ''' The reviews waiting for moderation, oldest first, with the reviewed product's name.
        ''' Columns: ID, ProductID, ProductName, UserID, ReviewDate, Rating, Karma, Description,
        ''' Approved.
        ''' </summary>
        Public Shared Function GetNotApprovedReviews() As DataSet
            Return Db.InDataSet(Db.GetTable("SELECT r.ID, r.ProductID, COALESCE(p.ProductName, '') AS ProductName, r.UserID, r.ReviewDate, r.Rating, r.Karma, r.Description, r.Approved FROM bvc_ProductReview r LEFT JOIN bvc_Product p ON p.ID = r.ProductID WHERE r.Approved = 0 ORDER BY r.ReviewDate, r.ID")).DataSet
        End Function

    End Class

End Namespace
