Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' A package of an order's items that ship, with the address it goes to. An order's packages
    ''' are stored in bvc_OrderPackage (ShippingServices.Packages). An order with none stored has
    ''' one package made from the order itself (see Order.GeneratePackages): it ships to the
    ''' order's shipping address, so reading or setting its DestinationAddress reads or sets the
    ''' order's ShippingAddress. Storing that package (ShippingServices.Packages.Update) makes it a
    ''' stored package of its own, keeping the order's values as they are then.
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

        ''' <summary>True when the package is the one made from this very order object.</summary>
        Friend Function IsMadeFrom(ByVal order As Orders.Order) As Boolean
            Return _Order IsNot Nothing AndAlso _Order Is order
        End Function

        ''' <summary>
        ''' Makes a package made from an order into a package of its own, to be stored: it keeps
        ''' the order's ID, shipping address, method and charge as they are now, no longer linked
        ''' to the order. Nothing happens to another package.
        ''' </summary>
        Friend Sub Detach()
            If _Order Is Nothing Then Return
            Dim o As Orders.Order = _Order
            Dim address As New Contacts.Address
            ContactServices.Addresses.Copy(o.ShippingAddress, address)
            address.ID = o.ShippingAddress.ID
            _OrderID = o.ID
            _ShippingMethodName = o.ShippingMethodName
            _ShippingServiceCode = CStr(o.ShippingMethodID)
            _ShippingCost = o.ShippingTotalBeforeDiscounts
            _Order = Nothing
            _DestinationAddress = address
        End Sub

    End Class

End Namespace
