Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' A package of an order's items that ship, with the address it goes to. A package of an order
    ''' ships to the order's shipping address: reading or setting its DestinationAddress reads or
    ''' sets the order's ShippingAddress.
    ''' </summary>
    <Serializable()> Partial Public Class Package

        Private _Order As Orders.Order
        Private _DestinationAddress As New Contacts.Address

        Public Sub New()
        End Sub

        Friend Sub New(ByVal order As Orders.Order)
            _Order = order
        End Sub

        Public Property DestinationAddress() As Contacts.Address
            Get
                If _Order IsNot Nothing Then Return _Order.ShippingAddress
                Return _DestinationAddress
            End Get
            Set(ByVal value As Contacts.Address)
                If _Order IsNot Nothing Then
                    _Order.ShippingAddress = value
                Else
                    _DestinationAddress = value
                End If
            End Set
        End Property

    End Class

End Namespace
