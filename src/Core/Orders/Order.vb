Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' An order; until it is placed it is the visitor's shopping cart.
    ''' </summary>
    Partial Public Class Order

        Private _ID As Integer = 0
        Private _ItemCount As Integer = 0
        Private _SubTotal As Decimal = 0
        Private _TotalWeight As Decimal = 0
        Private _ShippingAddress As New Contacts.Address

        Public Property ID() As Integer
            Get
                Return _ID
            End Get
            Set(ByVal value As Integer)
                _ID = value
            End Set
        End Property

        ''' <summary>
        ''' Units in the order: the sum of its line items' quantities.
        ''' </summary>
        Public ReadOnly Property ItemCount() As Integer
            Get
                Return _ItemCount
            End Get
        End Property

        ''' <summary>
        ''' The line items' totals before discounts, shipping and tax.
        ''' </summary>
        Public Property SubTotal() As Decimal
            Get
                Return _SubTotal
            End Get
            Set(ByVal value As Decimal)
                _SubTotal = value
            End Set
        End Property

        ''' <summary>
        ''' Weight of what ships: the sum of quantity times weight of the lines that ship.
        ''' </summary>
        Public ReadOnly Property TotalWeight() As Decimal
            Get
                Return _TotalWeight
            End Get
        End Property

        ''' <summary>
        ''' The address the order ships to; its CountryCode and StateCode choose the shipping
        ''' methods that serve it.
        ''' </summary>
        Public Property ShippingAddress() As Contacts.Address
            Get
                Return _ShippingAddress
            End Get
            Set(ByVal value As Contacts.Address)
                _ShippingAddress = value
            End Set
        End Property

        ''' <summary>The shipping method applied to the order (bvc_ShippingMethod.ID); 0 when none.</summary>
        Public Property ShippingMethodID As Integer
        ''' <summary>The applied shipping method's name as the customer saw it.</summary>
        Public Property ShippingMethodName As String = ""
        ''' <summary>The shipping charge, without the handling fee.</summary>
        Public Property ShippingTotal As Decimal
        ''' <summary>The store's handling fee charged on the order.</summary>
        Public Property HandlingFee As Decimal

        Friend Shared Function Load(ByVal id As Integer) As Order
            Dim row As DataRow = Db.GetRow("SELECT o.ID, COALESCE(SUM(l.Quantity), 0) AS ItemCount, COALESCE(SUM(l.Quantity * l.BasePrice), 0) AS SubTotal, " & _
                "COALESCE(SUM(CASE WHEN l.NonShipping = 0 THEN l.Quantity * l.Weight ELSE 0 END), 0) AS TotalWeight, " & _
                "o.ShipStreetLine1, o.ShipStreetLine2, o.ShipCity, o.ShipStateName, o.ShipStateCode, o.ShipPostalCode, o.ShipCountryName, o.ShipCountryCode, " & _
                "o.ShippingMethodID, o.ShippingMethodName, o.ShippingTotal, o.HandlingFee " & _
                "FROM bvc_Order o LEFT JOIN bvc_LineItem l ON l.OrderID = o.ID WHERE o.ID = @p0 GROUP BY o.ID", id)
            If row Is Nothing Then Return Nothing
            Dim o As New Order
            o._ID = CInt(row("ID"))
            o._ItemCount = CInt(row("ItemCount"))
            o._SubTotal = CDec(row("SubTotal"))
            o._TotalWeight = CDec(row("TotalWeight"))
            o._ShippingAddress.StreetLine1 = CStr(row("ShipStreetLine1"))
            o._ShippingAddress.StreetLine2 = CStr(row("ShipStreetLine2"))
            o._ShippingAddress.City = CStr(row("ShipCity"))
            o._ShippingAddress.StateName = CStr(row("ShipStateName"))
            o._ShippingAddress.StateCode = CInt(row("ShipStateCode"))
            o._ShippingAddress.PostalCode = CStr(row("ShipPostalCode"))
            o._ShippingAddress.CountryName = CStr(row("ShipCountryName"))
            o._ShippingAddress.CountryCode = CStr(row("ShipCountryCode"))
            o.ShippingMethodID = CInt(row("ShippingMethodID"))
            o.ShippingMethodName = CStr(row("ShippingMethodName"))
            o.ShippingTotal = CDec(row("ShippingTotal"))
            o.HandlingFee = CDec(row("HandlingFee"))
            o.LoadCheckout()
            o.LoadTotals()
            o.LoadDetails()
            Return o
        End Function

    End Class

End Namespace
