Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' A shopper's review of a product (bvc_ProductReview). It shows in the store once Approved.
    ''' Karma is the sum of the votes other shoppers gave the review.
    ''' </summary>
    Public Class ProductReview
        Public Property ID As Integer
        Public Property ProductID As String = ""
        Public Property UserID As Integer
        Public Property ReviewDate As DateTime = DateTime.Now
        Public Property Rating As Integer
        Public Property Karma As Integer
        Public Property Description As String = ""
        Public Property Approved As Boolean
    End Class

End Namespace
