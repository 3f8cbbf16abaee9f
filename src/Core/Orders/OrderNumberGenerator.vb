Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' Hands out the order numbers customers see, from the order number settings of the store
    ''' (WebAppSettings.LastOrderNumber, OrderNumberStepLow and OrderNumberStepHigh).
    ''' </summary>
    Public Class OrderNumberGenerator

        Private Shared ReadOnly _Lock As New Object
        Private Shared ReadOnly _Random As New Random

        ''' <summary>
        ''' The next order number: the last number handed out (LastOrderNumber) plus a step picked
        ''' at random from OrderNumberStepLow to OrderNumberStepHigh (both inclusive). The new
        ''' number is stored as LastOrderNumber.
        ''' </summary>
        Public Shared Function GenerateNewOrderNumber() As Integer
            SyncLock _Lock
                Dim result As Integer = WebAppSettings.LastOrderNumber + _Random.Next(WebAppSettings.OrderNumberStepLow, WebAppSettings.OrderNumberStepHigh + 1)
                WebAppSettings.LastOrderNumber = result
                Return result
            End SyncLock
        End Function

    End Class

End Namespace
