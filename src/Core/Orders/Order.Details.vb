Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' What the order's details show of a placed order: its number and time, its state, the key of
    ''' its downloads, the customer's instructions, and its lines by package.
    ''' </summary>
    Partial Public Class Order

        Private _CompletedOrderID As String = ""
        Private _TimeOfOrder As DateTime = DateTime.MinValue
        Private _StatusCode As OrderStatusCode = OrderStatusCode.Shopping
        Private _PaymentStatus As OrderPaymentStatus = OrderPaymentStatus.Unpaid
        Private _ShippingStatus As OrderShippingStatus = OrderShippingStatus.Unknown
        Private _DownloadKey As String = ""
        Private _Instructions As String = ""

        ''' <summary>
        ''' The order number the customer sees (bvc_Order.OrderNumber); "" until the order is
        ''' placed.
        ''' </summary>
        Public Property CompletedOrderID() As String
            Get
                Return _CompletedOrderID
            End Get
            Set(ByVal value As String)
                _CompletedOrderID = value
            End Set
        End Property

        ''' <summary>
        ''' When the order was placed (bvc_Order.OrderDate); DateTime.MinValue until then.
        ''' </summary>
        Public Property TimeOfOrder() As DateTime
            Get
                Return _TimeOfOrder
            End Get
            Set(ByVal value As DateTime)
                _TimeOfOrder = value
            End Set
        End Property

        ''' <summary>The state of the order (bvc_Order.Status).</summary>
        Public Property StatusCode() As OrderStatusCode
            Get
                Return _StatusCode
            End Get
            Set(ByVal value As OrderStatusCode)
                _StatusCode = value
            End Set
        End Property

        ''' <summary>How far the order is paid (bvc_Order.PaymentStatus).</summary>
        Public Property PaymentStatus() As OrderPaymentStatus
            Get
                Return _PaymentStatus
            End Get
            Set(ByVal value As OrderPaymentStatus)
                _PaymentStatus = value
            End Set
        End Property

        ''' <summary>How far the order is shipped (bvc_Order.ShippingStatus).</summary>
        Public Property ShippingStatus() As OrderShippingStatus
            Get
                Return _ShippingStatus
            End Get
            Set(ByVal value As OrderShippingStatus)
                _ShippingStatus = value
            End Set
        End Property

        ''' <summary>
        ''' The key that gives the customer the order's files to download (see
        ''' CatalogServices.Files); "" when there is none.
        ''' </summary>
        Public Property DownloadKey() As String
            Get
                Return _DownloadKey
            End Get
            Set(ByVal value As String)
                _DownloadKey = value
            End Set
        End Property

        ''' <summary>The customer's instructions for the order, as typed.</summary>
        Public Property Instructions() As String
            Get
                Return _Instructions
            End Get
            Set(ByVal value As String)
                _Instructions = value
            End Set
        End Property

        ''' <summary>
        ''' The lines that do not ship (marked NonShipping), oldest first, as OrderItems.
        ''' </summary>
        Public Function GetNonShippingItems() As ArrayList
            Dim list As New ArrayList
            For Each item As OrderItem In Items
                If item.NonShipping Then list.Add(item)
            Next
            Return list
        End Function

        ''' <summary>
        ''' The lines in the order's package with this ID, oldest first, as OrderItems (see
        ''' ShippingServices.Packages). Empty when no package of the order has the ID.
        ''' </summary>
        Public Function GetItemsForPackage(ByVal packageID As Integer) As ArrayList
            Return ShippingServices.Packages.ItemsInPackage(Me, packageID)
        End Function

        ''' <summary>
        ''' Reads the order's number, time, state, download key and instructions from bvc_Order.
        ''' </summary>
        Friend Sub LoadDetails()
            Dim row As DataRow = Db.GetRow("SELECT OrderNumber, OrderDate, Status, PaymentStatus, ShippingStatus, DownloadKey, Instructions FROM bvc_Order WHERE ID = @p0", ID)
            If row Is Nothing Then Return
            _CompletedOrderID = row("OrderNumber") & ""
            If Not IsDBNull(row("OrderDate")) Then _TimeOfOrder = CDate(row("OrderDate"))
            _StatusCode = CType(CInt(row("Status")), OrderStatusCode)
            _PaymentStatus = CType(CInt(row("PaymentStatus")), OrderPaymentStatus)
            _ShippingStatus = CType(CInt(row("ShippingStatus")), OrderShippingStatus)
            _DownloadKey = row("DownloadKey") & ""
            _Instructions = row("Instructions") & ""
        End Sub

    End Class

End Namespace
