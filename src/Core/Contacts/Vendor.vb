Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' A company the store buys products from (bvc_Vendor).
    ''' </summary>
    Public Class Vendor
        Public Property ID As Integer
        Public Property DisplayName As String = ""
        Public Property EmailAddress As String = ""
        Public Property Address As New Address
    End Class

End Namespace
