Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' Where an order line stands in the store's handling (bvc_LineItem.StatusCode).
    ''' </summary>
    Public Enum OrderItemStatusCode
        AwaitingProcessing = 0
    End Enum

    Partial Public Class OrderItem

        ''' <summary>How many of the line the customer sent back; never more than QtyShipped.</summary>
        Public Property QtyReturned As Integer

        ''' <summary>Where the line stands in the store's handling.</summary>
        Public Property StatusCode As OrderItemStatusCode = OrderItemStatusCode.AwaitingProcessing

        ''' <summary>StatusCode as its number.</summary>
        Public Property StatusCodeAsInteger() As Integer
            Get
                Return CInt(StatusCode)
            End Get
            Set(ByVal value As Integer)
                StatusCode = CType(value, OrderItemStatusCode)
            End Set
        End Property

        ''' <summary>The line's status in words, as the admin pages show it.</summary>
        Public Property StatusName As String = ""

    End Class

End Namespace
