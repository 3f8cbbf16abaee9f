Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' An order; until it is placed it is the visitor's shopping cart.
    ''' </summary>
    Public Class Order

        Private _ID As Integer = 0
        Private _ItemCount As Integer = 0
        Private _SubTotal As Decimal = 0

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
        Public ReadOnly Property SubTotal() As Decimal
            Get
                Return _SubTotal
            End Get
        End Property

        Friend Shared Function Load(ByVal id As Integer) As Order
            Dim row As DataRow = Db.GetRow("SELECT o.ID, COALESCE(SUM(l.Quantity), 0) AS ItemCount, COALESCE(SUM(l.Quantity * l.BasePrice), 0) AS SubTotal FROM bvc_Order o LEFT JOIN bvc_LineItem l ON l.OrderID = o.ID WHERE o.ID = @p0 GROUP BY o.ID", id)
            If row Is Nothing Then Return Nothing
            Dim o As New Order
            o._ID = CInt(row("ID"))
            o._ItemCount = CInt(row("ItemCount"))
            o._SubTotal = CDec(row("SubTotal"))
            Return o
        End Function

    End Class

End Namespace
