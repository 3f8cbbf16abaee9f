Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Amazon's data for products imported from Amazon (product type -100, whose ID is the ASIN),
    ''' kept in the application cache for an hour.
    ''' </summary>
    Public Class AmazonCache

        ''' <summary>
        ''' The Amazon item for the product, or Nothing when Amazon has none.
        ''' </summary>
        Public Shared Function GetAmazonProduct(ByVal productID As String) As TorriTra.AmazonWebServices3.AmazonProduct
            Dim key As String = "AmazonProduct:" & productID
            Dim item As TorriTra.AmazonWebServices3.AmazonProduct = TryCast(HttpRuntime.Cache(key), TorriTra.AmazonWebServices3.AmazonProduct)
            If item Is Nothing Then
                item = TorriTra.AmazonWebServices3.AmazonWebServices3.FindAmazonProduct(productID, WebAppSettings.AmazonAssociateID)
                If item IsNot Nothing Then HttpRuntime.Cache.Insert(key, item, Nothing, DateTime.Now.AddHours(1), System.Web.Caching.Cache.NoSlidingExpiration)
            End If
            Return item
        End Function

    End Class

End Namespace
