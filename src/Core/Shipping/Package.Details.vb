Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' What is kept of a package (bvc_OrderPackage): its order, how it ships and at what charge,
    ''' its tracking number and ship date, and its dimensions.
    ''' </summary>
    Partial Public Class Package

        Private _ID As Integer = 0
        Private _OrderID As Integer = 0
        Private _ShippingMethodName As String = ""
        Private _ShippingServiceCode As String = ""
        Private _ShippingCost As Decimal = 0

        ''' <summary>
        ''' The package's ID (bvc_OrderPackage.ID); 0 before it is stored. The package made from an
        ''' order that has none stored (see Order.GeneratePackages) has the order's ID made
        ''' negative, so that ShippingServices.Packages.GetPackageByID finds it again and tells it
        ''' from a stored package.
        ''' </summary>
        Public Property ID() As Integer
            Get
                If _Order IsNot Nothing Then Return -_Order.ID
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        ''' <summary>The order (bvc_Order.ID) the package belongs to.</summary>
        Public Property OrderID() As Integer
            Get
                If _Order IsNot Nothing Then Return _Order.ID
                Return _OrderID
            End Get
            Set(ByVal value As Integer)
                _OrderID = value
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

        ''' <summary>
        ''' The shipping method the package goes by (bvc_ShippingMethod.ID) as text: for a package
        ''' made from an order, the order's ShippingMethodID.
        ''' </summary>
        Public Property ShippingServiceCode() As String
            Get
                If _Order IsNot Nothing Then Return CStr(_Order.ShippingMethodID)
                Return _ShippingServiceCode
            End Get
            Set(ByVal value As String)
                If _Order IsNot Nothing Then
                    If IsNumeric(value) Then _Order.ShippingMethodID = CInt(value)
                Else
                    _ShippingServiceCode = value & ""
                End If
            End Set
        End Property

        ''' <summary>
        ''' What shipping the package is charged: for a package made from an order, the order's
        ''' shipping charge before shipping discounts.
        ''' </summary>
        Public Property ShippingCost() As Decimal
            Get
                If _Order IsNot Nothing Then Return _Order.ShippingTotalBeforeDiscounts
                Return _ShippingCost
            End Get
            Set(ByVal value As Decimal)
                If _Order IsNot Nothing Then
                    _Order.ShippingTotal = value
                Else
                    _ShippingCost = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The carrier's service the package ships by (see GenerateTrackingLink); None until staff
        ''' choose a carrier when shipping it.
        ''' </summary>
        Public Property ShippingType As ShippingMethodType2 = ShippingMethodType2.None

        ''' <summary>The carrier's tracking number once the package has shipped; "" before.</summary>
        Public Property TrackingNumber As String = ""

        ''' <summary>When the package was last shipped from the ship page; Date.MinValue before.</summary>
        Public Property ShipDate As Date = Date.MinValue

        ''' <summary>Weight of the package (see ShippingServices.Packages.TotalPackageDimensions).</summary>
        Public Property Weight As Decimal
        ''' <summary>Length of the package: its longest item's.</summary>
        Public Property Length As Decimal
        ''' <summary>Width of the package: its widest item's.</summary>
        Public Property Width As Decimal
        ''' <summary>Height of the package: its items' heights stacked.</summary>
        Public Property Height As Decimal

    End Class

    ''' <summary>
    ''' Whether a package still has items to ship (ShippingServices.Packages.GetPackageShippingStatus).
    ''' </summary>
    Public Enum PackageShippingStatus
        ''' <summary>Some item of the package, or the package itself when empty, is still to ship.</summary>
        ToShip = 0
        ''' <summary>Every item of the package has shipped in full.</summary>
        Shipped = 1
    End Enum

End Namespace
