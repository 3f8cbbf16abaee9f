Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' The order's state in words, with how far it is paid and shipped, e.g. "In Process,
        ''' Paid, Not Shipped". The shipping part is left out while the shipping status is
        ''' Unknown.
        ''' </summary>
        Public Shared Function TranslateOrderCodesToFriendlyName(ByVal statusCode As OrderStatusCode, ByVal paymentStatus As OrderPaymentStatus, ByVal shippingStatus As OrderShippingStatus) As String
            Dim result As String
            Select Case statusCode
                Case OrderStatusCode.Shopping
                    result = "Shopping Cart"
                Case OrderStatusCode.InProcess
                    result = "In Process"
                Case OrderStatusCode.OnHold
                    result = "On Hold"
                Case OrderStatusCode.Problem
                    result = "Problem"
                Case OrderStatusCode.Completed
                    result = "Complete"
                Case OrderStatusCode.Cancelled
                    result = "Cancelled"
                Case OrderStatusCode.Voided
                    result = "Voided"
                Case Else
                    result = "Unknown"
            End Select
            Select Case paymentStatus
                Case OrderPaymentStatus.Unpaid
                    result &= ", Unpaid"
                Case OrderPaymentStatus.Authorized
                    result &= ", Payment Authorized"
                Case OrderPaymentStatus.Paid
                    result &= ", Paid"
                Case OrderPaymentStatus.Problem
                    result &= ", Payment Problem"
            End Select
            Select Case shippingStatus
                Case OrderShippingStatus.Unshipped
                    result &= ", Not Shipped"
                Case OrderShippingStatus.PartiallyShipped
                    result &= ", Partially Shipped"
                Case OrderShippingStatus.Shipped
                    result &= ", Shipped"
            End Select
            Return result
        End Function

        Partial Public Class OrderItems

            ''' <summary>
            ''' The order line (bvc_LineItem) with this ID, or Nothing.
            ''' </summary>
            Public Shared Function GetByID(ByVal orderItemID As Integer) As OrderItem
                Dim r As DataRow = Db.GetRow("SELECT * FROM bvc_LineItem WHERE ID = @p0", orderItemID)
                If r Is Nothing Then Return Nothing
                Return ReadLineItem(r)
            End Function

        End Class

    End Class

End Namespace
