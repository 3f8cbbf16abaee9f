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
            Dim result As String = TranslateStatusCodeToString(statusCode) & ", " & TranslatePaymentStatusCodeToString(paymentStatus)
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

        ''' <summary>
        ''' The order's state in words, as the order pages name it, e.g. "In Process".
        ''' </summary>
        Public Shared Function TranslateStatusCodeToString(ByVal s As OrderStatusCode) As String
            Select Case s
                Case OrderStatusCode.Shopping : Return "Shopping Cart"
                Case OrderStatusCode.InProcess : Return "In Process"
                Case OrderStatusCode.OnHold : Return "On Hold"
                Case OrderStatusCode.Problem : Return "Problem"
                Case OrderStatusCode.Completed : Return "Complete"
                Case OrderStatusCode.Cancelled : Return "Cancelled"
                Case OrderStatusCode.Voided : Return "Voided"
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' How far the order is paid in words, as the order pages name it, e.g. "Payment Authorized".
        ''' </summary>
        Public Shared Function TranslatePaymentStatusCodeToString(ByVal p As OrderPaymentStatus) As String
            Select Case p
                Case OrderPaymentStatus.Unpaid : Return "Unpaid"
                Case OrderPaymentStatus.Authorized : Return "Payment Authorized"
                Case OrderPaymentStatus.Paid : Return "Paid"
                Case OrderPaymentStatus.Problem : Return "Payment Problem"
                Case Else : Return "Unknown"
            End Select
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
