Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' What the admin's order pages show and change of an order: its notes, what its payments add
    ''' up to, and storing its state, instructions and what became of its lines.
    ''' </summary>
    Partial Public Class Order

        ''' <summary>
        ''' The store's notes on the order (bvc_OrderNote), oldest first. Read each time, so notes
        ''' added or deleted show at once.
        ''' </summary>
        Public ReadOnly Property Notes() As OrderNote()
            Get
                Return OrderServices.OrderNotes.GetNotesForOrder(_ID)
            End Get
        End Property

        ''' <summary>
        ''' What card authorizations hold for the order: the payment records marked
        ''' AuthorizationOnly.
        ''' </summary>
        Public ReadOnly Property PaymentTotalAuthorized() As Decimal
            Get
                Dim total As Decimal = 0
                For Each p As OrderPayment In Payments
                    If p.AuthorizationOnly AndAlso p.PaymentType <> Interfaces.PaymentRecordType.Refund Then total += p.Amount
                Next
                Return total
            End Get
        End Property

        ''' <summary>
        ''' The money received on the order: its payment records of type Received, less the record
        ''' of the payment method the customer chose at checkout (see
        ''' OrderServices.FindPaymentMethodIndex; it says how the order is to be paid, not what was
        ''' paid) and the authorizations. Gift certificates received count.
        ''' </summary>
        Public ReadOnly Property PaymentTotalRecieved() As Decimal
            Get
                Dim total As Decimal = 0
                Dim methodIndex As Integer = OrderServices.FindPaymentMethodIndex(Me)
                For i As Integer = 0 To Payments.Length - 1
                    Dim p As OrderPayment = Payments(i)
                    If i <> methodIndex AndAlso p.PaymentType = Interfaces.PaymentRecordType.Received AndAlso Not p.AuthorizationOnly Then total += p.Amount
                Next
                Return total
            End Get
        End Property

        ''' <summary>
        ''' The money refunded on the order: its payment records of type Refund.
        ''' </summary>
        Public ReadOnly Property PaymentTotalRefunded() As Decimal
            Get
                Dim total As Decimal = 0
                For Each p As OrderPayment In Payments
                    If p.PaymentType = Interfaces.PaymentRecordType.Refund Then total += p.Amount
                Next
                Return total
            End Get
        End Property

        ''' <summary>
        ''' Stores the order's state, payment and shipping status aside (Status, ShippingStatus),
        ''' its instructions, and what became of each of its lines (OrderItems.Update), as
        ''' SaveOrder does.
        ''' </summary>
        Friend Sub SaveStatus()
            Db.Execute("UPDATE bvc_Order SET Status = @p0, ShippingStatus = @p1, Instructions = @p2 WHERE ID = @p3", _
                CInt(StatusCode), CInt(ShippingStatus), Instructions & "", _ID)
            For Each item As OrderItem In Items
                OrderServices.OrderItems.SaveStatus(item)
            Next
        End Sub

    End Class

End Namespace
