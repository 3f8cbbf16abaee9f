Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' An order's state, payment status and shipping status: setting them, working them out from
    ''' the order's payments and shipped lines, voiding and deleting orders, and payment methods in
    ''' words.
    ''' </summary>
    Partial Public Class OrderServices

        ''' <summary>
        ''' Sets the order's state (bvc_Order.Status). With AutoEmailStatusChanges on, a change is
        ''' mailed to the customer (MailServices.EmailOrder). False when there is no such order.
        ''' </summary>
        Public Shared Function UpdateOrderStatus(ByVal orderID As Integer, ByVal status As OrderStatusCode) As Boolean
            Return UpdateStatusColumn(orderID, "Status", CInt(status))
        End Function

        ''' <summary>
        ''' Sets how far the order is paid (bvc_Order.PaymentStatus). With AutoEmailStatusChanges
        ''' on, a change is mailed to the customer. An order now Paid gets the gift certificates it
        ''' bought (GenerateGiftCertificatesWhenPaid). False when there is no such order.
        ''' </summary>
        Public Shared Function UpdateOrderPaymentStatus(ByVal orderID As Integer, ByVal paymentStatus As OrderPaymentStatus) As Boolean
            If Not UpdateStatusColumn(orderID, "PaymentStatus", CInt(paymentStatus)) Then Return False
            If paymentStatus = OrderPaymentStatus.Paid Then GenerateGiftCertificatesWhenPaid(orderID)
            Return True
        End Function

        ''' <summary>
        ''' Sets how far the order is shipped (bvc_Order.ShippingStatus). With
        ''' AutoEmailStatusChanges on, a change is mailed to the customer. False when there is no
        ''' such order.
        ''' </summary>
        Public Shared Function UpdateOrderShippingStatus(ByVal orderID As Integer, ByVal shippingStatus As OrderShippingStatus) As Boolean
            Return UpdateStatusColumn(orderID, "ShippingStatus", CInt(shippingStatus))
        End Function

        ''' <summary>
        ''' Sets one of bvc_Order's status columns (named by the caller, never by input) and mails
        ''' the change when AutoEmailStatusChanges is on.
        ''' </summary>
        Private Shared Function UpdateStatusColumn(ByVal orderID As Integer, ByVal column As String, ByVal value As Integer) As Boolean
            Dim current As Object = Db.Scalar("SELECT " & column & " FROM bvc_Order WHERE ID = @p0", orderID)
            If current Is Nothing Then Return False
            If CInt(current) = value Then Return True
            Db.Execute("UPDATE bvc_Order SET " & column & " = @p0, LastUpdated = @p1 WHERE ID = @p2", value, DateTime.Now, orderID)
            If WebAppSettings.AutoEmailStatusChanges Then
                Dim o As Order = GetExistingOrder(orderID)
                If o IsNot Nothing Then MailServices.EmailOrder(o, OrderEmailType.StatusUpdate)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Works out how far the order is paid from its payments against its grand total and
        ''' stores it: Paid when what was received less what was refunded covers the grand total;
        ''' otherwise Authorized while card authorizations are held; otherwise Unpaid. False when
        ''' there is no such order.
        ''' </summary>
        Public Shared Function EvaluateOrderPaymentStatus(ByVal orderID As Integer) As Boolean
            Dim o As Order = GetExistingOrder(orderID)
            If o Is Nothing Then Return False
            Dim status As OrderPaymentStatus
            If o.PaymentTotalRecieved - o.PaymentTotalRefunded >= o.GrandTotal Then
                status = OrderPaymentStatus.Paid
            ElseIf o.PaymentTotalAuthorized > 0 Then
                status = OrderPaymentStatus.Authorized
            Else
                status = OrderPaymentStatus.Unpaid
            End If
            Return UpdateOrderPaymentStatus(orderID, status)
        End Function

        ''' <summary>
        ''' Works out how far the order is shipped from its lines that ship (not NonShipping) and
        ''' stores it: NothingToShip when none ships, Unshipped when none of them has shipped,
        ''' Shipped when each has shipped its whole quantity, PartiallyShipped in between. False
        ''' when there is no such order.
        ''' </summary>
        Public Shared Function EvaluateOrderShippingStatus(ByVal orderID As Integer) As Boolean
            Dim o As Order = GetExistingOrder(orderID)
            If o Is Nothing Then Return False
            Dim lines As Integer = 0
            Dim shipped As Integer = 0
            Dim allShipped As Boolean = True
            For Each item As OrderItem In o.Items
                If Not item.NonShipping Then
                    lines += 1
                    shipped += item.QtyShipped
                    If item.QtyShipped < item.Qty Then allShipped = False
                End If
            Next
            Dim status As OrderShippingStatus
            If lines = 0 Then
                status = OrderShippingStatus.NothingToShip
            ElseIf allShipped Then
                status = OrderShippingStatus.Shipped
            ElseIf shipped = 0 Then
                status = OrderShippingStatus.Unshipped
            Else
                status = OrderShippingStatus.PartiallyShipped
            End If
            Return UpdateOrderShippingStatus(orderID, status)
        End Function

        ''' <summary>
        ''' Marks an order In Process complete once it is paid and shipped (or has nothing to
        ''' ship). Orders in any other state are left as they are. False when there is no such
        ''' order.
        ''' </summary>
        Public Shared Function EvaluateOrderCompleteStatus(ByVal orderID As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT Status, PaymentStatus, ShippingStatus FROM bvc_Order WHERE ID = @p0", orderID)
            If r Is Nothing Then Return False
            If CInt(r("Status")) = CInt(OrderStatusCode.InProcess) AndAlso CInt(r("PaymentStatus")) = CInt(OrderPaymentStatus.Paid) _
                AndAlso (CInt(r("ShippingStatus")) = CInt(OrderShippingStatus.Shipped) OrElse CInt(r("ShippingStatus")) = CInt(OrderShippingStatus.NothingToShip)) Then
                Return UpdateOrderStatus(orderID, OrderStatusCode.Completed)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Voids the order: its state becomes Voided and, unless inventory is disabled, its lines'
        ''' quantities go back to stock (of their inventory keys when not "0"). An order already
        ''' voided or cancelled keeps its stock as it is. False when there is no such order.
        ''' </summary>
        Public Shared Function VoidOrder(ByVal orderID As Integer) As Boolean
            Dim current As Object = Db.Scalar("SELECT Status FROM bvc_Order WHERE ID = @p0", orderID)
            If current Is Nothing Then Return False
            If CInt(current) = CInt(OrderStatusCode.Voided) OrElse CInt(current) = CInt(OrderStatusCode.Cancelled) Then Return True
            If Not WebAppSettings.DisableInventory Then
                For Each item As OrderItem In LoadLineItems(orderID)
                    If item.InventoryKey <> "0" Then
                        CatalogServices.ProductInventory.AdjustProductKeyInventory(item.ProductID, item.InventoryKey, item.Qty)
                    Else
                        CatalogServices.ProductInventory.AdjustProductInventory(item.ProductID, item.Qty)
                    End If
                Next
            End If
            Return UpdateOrderStatus(orderID, OrderStatusCode.Voided)
        End Function

        ''' <summary>
        ''' Deletes the order with its lines, payments, coupons and notes. False when it was not
        ''' stored.
        ''' </summary>
        Public Shared Function DeleteOrder(ByVal o As Order) As Boolean
            If o Is Nothing OrElse o.ID <= 0 Then Return False
            Db.Execute("DELETE FROM bvc_LineItem WHERE OrderID = @p0", o.ID)
            Db.Execute("DELETE FROM bvc_OrderPayment WHERE OrderID = @p0", o.ID)
            Db.Execute("DELETE FROM bvc_OrderCoupon WHERE OrderID = @p0", o.ID)
            Db.Execute("DELETE FROM bvc_OrderNote WHERE OrderID = @p0", o.ID)
            Db.Execute("DELETE FROM bvc_OrderPackage WHERE OrderID = @p0", o.ID)
            Return Db.Execute("DELETE FROM bvc_Order WHERE ID = @p0", o.ID) > 0
        End Function

        ''' <summary>
        ''' The index in the order's Payments of the record of the payment method the customer
        ''' chose at checkout: its first payment of type Received that is not a gift certificate.
        ''' -1 when it has none.
        ''' </summary>
        Public Shared Function FindPaymentMethodIndex(ByVal o As Order) As Integer
            If o Is Nothing Then Return -1
            For i As Integer = 0 To o.Payments.Length - 1
                If o.Payments(i).PaymentType = Interfaces.PaymentRecordType.Received AndAlso o.Payments(i).PaymentMethod <> Interfaces.PaymentMethod.GiftCertificate Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The payment method in words, e.g. "Purchase Order".
        ''' </summary>
        Public Shared Function TranslatePaymentMethodCodeToString(ByVal pm As Interfaces.PaymentMethod) As String
            Select Case pm
                Case Interfaces.PaymentMethod.CreditCard : Return "Credit Card"
                Case Interfaces.PaymentMethod.GiftCertificate : Return "Gift Certificate"
                Case Interfaces.PaymentMethod.PayPal : Return "PayPal"
                Case Interfaces.PaymentMethod.PurchaseOrder : Return "Purchase Order"
                Case Interfaces.PaymentMethod.Telephone : Return "Telephone"
                Case Interfaces.PaymentMethod.Email : Return "E-mail"
                Case Interfaces.PaymentMethod.Fax : Return "Fax"
                Case Interfaces.PaymentMethod.Check : Return "Check/Money Order"
                Case Interfaces.PaymentMethod.Cash : Return "Cash"
                Case Interfaces.PaymentMethod.CustomerAccount : Return "Customer Account"
                Case Interfaces.PaymentMethod.Data : Return "Data"
                Case Interfaces.PaymentMethod.ElectronicCheck : Return "Electronic Check"
                Case Else : Return "Other"
            End Select
        End Function

    End Class

End Namespace
