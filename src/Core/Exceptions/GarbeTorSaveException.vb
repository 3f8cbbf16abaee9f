Namespace TorriTra.IXNOTRO.Core.Exceptions

    ''' <summary>
    ''' Saving a record failed; the Message is fit to show to the user (the new user form shows it).
    ''' </summary>
    Public Class GarbeTorSaveException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
