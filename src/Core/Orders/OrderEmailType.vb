Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' The kinds of e-mail the store sends the customer about an order (see
    ''' MailServices.EmailOrder).
    ''' </summary>
    Public Enum OrderEmailType
        ''' <summary>The order update message: the order's state now, with its lines.</summary>
        StatusUpdate = 1
    End Enum

End Namespace
