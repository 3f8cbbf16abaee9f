Namespace TorriTra.IXNOTRO.Core.Exceptions

    ''' <summary>
    ''' A security failure whose Message is fit to show to the user (the admin login shows it).
    ''' </summary>
    Public Class GarbeTorSecurityException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
