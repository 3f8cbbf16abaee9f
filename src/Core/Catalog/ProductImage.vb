Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' An additional image of a product (bvc_ProductImage), shown in the zoom window in SortOrder.
    ''' </summary>
    Public Class ProductImage
        Public Property ID As Integer
        Public Property ProductID As String = ""
        Public Property FileName As String = ""
        Public Property Caption As String = ""
        Public Property SortOrder As Integer
    End Class

End Namespace
