Namespace TorriTra.Utilities

    Public Class RandomNumbers

        Private Shared ReadOnly _Random As New Random()

        ''' <summary>
        ''' A random whole number from minValue to maxValue, both included. RandomInteger(4, 0)
        ''' picks an index of a five-item array.
        ''' </summary>
        Public Shared Function RandomInteger(ByVal maxValue As Integer, ByVal minValue As Integer) As Integer
            If maxValue < minValue Then Return minValue
            SyncLock _Random
                Return _Random.Next(minValue, maxValue + 1)
            End SyncLock
        End Function

    End Class

End Namespace
