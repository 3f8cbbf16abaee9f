Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Shoppers' reviews of products (bvc_ProductReview); a review shows in the store once staff
    ''' have approved it.
    ''' </summary>
    Public Class ProductReviews

        Private Const ListSql As String = "SELECT r.ID, r.ProductID, COALESCE(p.ProductName, '') AS ProductName, r.UserID, r.ReviewDate, r.Rating, r.Karma, r.Description, r.Approved FROM bvc_ProductReview r LEFT JOIN bvc_Product p ON p.ID = r.ProductID"

        ''' <summary>
        ''' The reviews waiting for moderation, oldest first, with the reviewed product's name.
        ''' Columns: ID, ProductID, ProductName, UserID, ReviewDate, Rating, Karma, Description,
        ''' Approved.
        ''' </summary>
        Public Shared Function GetNotApprovedReviews() As DataSet
            Return Db.InDataSet(Db.GetTable("SELECT r.ID, r.ProductID, COALESCE(p.ProductName, '') AS ProductName, r.UserID, r.ReviewDate, r.Rating, r.Karma, r.Description, r.Approved FROM bvc_ProductReview r LEFT JOIN bvc_Product p ON p.ID = r.ProductID WHERE r.Approved = 0 ORDER BY r.ReviewDate, r.ID")).DataSet
        End Function

        ''' <summary>
        ''' The review, or Nothing when there is no review with that ID.
        ''' </summary>
        Public Shared Function GetReview(ByVal reviewID As Integer) As ProductReview
            Dim r As DataRow = Db.GetRow("SELECT ID, ProductID, UserID, ReviewDate, Rating, Karma, Description, Approved FROM bvc_ProductReview WHERE ID = @p0", reviewID)
            If r Is Nothing Then Return Nothing
            Dim review As New ProductReview
            review.ID = CInt(r("ID"))
            review.ProductID = r("ProductID") & ""
            review.UserID = CInt(r("UserID"))
            review.ReviewDate = CDate(r("ReviewDate"))
            review.Rating = CInt(r("Rating"))
            review.Karma = CInt(r("Karma"))
            review.Description = r("Description") & ""
            review.Approved = (CInt(r("Approved")) = 1)
            Return review
        End Function

        ''' <summary>
        ''' Adds the review and sets its ID.
        ''' </summary>
        Public Shared Function CreateNew(ByRef review As ProductReview) As Boolean
            review.ID = Db.Insert("INSERT INTO bvc_ProductReview (ProductID, UserID, ReviewDate, Rating, Karma, Description, Approved) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", review.ProductID, review.UserID, review.ReviewDate, review.Rating, review.Karma, review.Description & "", If(review.Approved, 1, 0))
            Return review.ID > 0
        End Function

        ''' <summary>
        ''' Saves the review's fields; False when there is no review with its ID.
        ''' </summary>
        Public Shared Function Update(ByRef review As ProductReview) As Boolean
            Return Db.Execute("UPDATE bvc_ProductReview SET ProductID = @p0, UserID = @p1, ReviewDate = @p2, Rating = @p3, Karma = @p4, Description = @p5, Approved = @p6 WHERE ID = @p7", review.ProductID, review.UserID, review.ReviewDate, review.Rating, review.Karma, review.Description & "", If(review.Approved, 1, 0), review.ID) > 0
        End Function

        ''' <summary>
        ''' Adds karmaModifier (a shopper's vote, such as 1 or -1) to the review's karma.
        ''' </summary>
        Public Shared Function UpdateKarma(ByVal reviewID As Integer, ByVal karmaModifier As Integer) As Boolean
            Return Db.Execute("UPDATE bvc_ProductReview SET Karma = Karma + @p0 WHERE ID = @p1", karmaModifier, reviewID) > 0
        End Function

        Public Shared Function ApproveReview(ByVal reviewID As Integer) As Boolean
            Return Db.Execute("UPDATE bvc_ProductReview SET Approved = 1 WHERE ID = @p0", reviewID) > 0
        End Function

        Public Shared Function Delete(ByVal reviewID As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_ProductReview WHERE ID = @p0", reviewID) > 0
        End Function

        ''' <summary>
        ''' The product's reviews, newest first; approved ones only unless showNotApproved.
        ''' Columns as GetNotApprovedReviews.
        ''' </summary>
        Public Shared Function GetForProduct(ByVal productID As String, ByVal showNotApproved As Boolean) As DataSet
            Return Db.InDataSet(Db.GetTable(ListSql & " WHERE r.ProductID = @p0" & If(showNotApproved, "", " AND r.Approved = 1") & " ORDER BY r.ReviewDate DESC, r.ID DESC", productID)).DataSet
        End Function

        ''' <summary>
        ''' The user's reviews, newest first; approved ones only unless showNotApproved. Columns as
        ''' GetNotApprovedReviews.
        ''' </summary>
        Public Shared Function GetForUser(ByVal userID As Integer, ByVal showNotApproved As Boolean) As DataSet
            Return Db.InDataSet(Db.GetTable(ListSql & " WHERE r.UserID = @p0" & If(showNotApproved, "", " AND r.Approved = 1") & " ORDER BY r.ReviewDate DESC, r.ID DESC", userID)).DataSet
        End Function

    End Class

End Namespace
