Namespace TorriTra.IXNOTRO.Core.Contacts

    ''' <summary>
    ''' A company that makes products the store sells (bvc_Manufacturer).
    ''' </summary>
    Public Class Manufacturer
        Public Property ID As Integer
        Public Property DisplayName As String = ""
        Public Property EmailAddress As String = ""
        Public Property Address As New Address
    End Class

End Namespace
