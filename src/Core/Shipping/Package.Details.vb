Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' What the order's details show of a package: its ID, how it ships and its tracking number.
    ''' </summary>
    Partial Public Class Package

        Private _ID As Integer = 0
        Private _ShippingMethodName As String = ""

        ''' <summary>
        ''' The package's ID. A package made from an order (one per order, see
        ''' Order.GeneratePackages) has the order's ID, so ShippingServices.Packages.GetPackageByID
        ''' finds it again.
        ''' </summary>
        Public Property ID() As Integer
            Get
                If _Order IsNot Nothing Then Return _Order.ID
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        ''' <summary>
        ''' The name of the shipping method the package goes by: for a package made from an order,
        ''' the order's ShippingMethodName.
        ''' </summary>
        Public Property ShippingMethodName() As String
            Get
                If _Order IsNot Nothing Then Return _Order.ShippingMethodName
                Return _ShippingMethodName
            End Get
            Set(ByVal value As String)
                If _Order IsNot Nothing Then
                    _Order.ShippingMethodName = value
                Else
                    _ShippingMethodName = value
                End If
            End Set
        End Property

        ''' <summary>The carrier's service the package ships by (see GenerateTrackingLink).</summary>
        Public Property ShippingType As ShippingMethodType2 = ShippingMethodType2.None

        ''' <summary>The carrier's tracking number once the package has shipped; "" before.</summary>
        Public Property TrackingNumber As String = ""

    End Class

End Namespace
