Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' A product of the catalog (bvc_Product); its ID is text such as a GUID or a code the store
    ''' chose.
    ''' </summary>
    Public Class Product
        Public Property ID As String = ""
        Public Property ProductName As String = ""
        Public Property SitePrice As Decimal
        Public Property ImageFileSmall As String = ""
    End Class

End Namespace
