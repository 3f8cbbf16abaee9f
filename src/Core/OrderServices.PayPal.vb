Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Stores how far the order is paid (Order.PaymentStatus in bvc_Order.PaymentStatus), as
        ''' SaveOrder does for an order whose payment a PayPal notice completes (paypal.aspx).
        ''' </summary>
        Friend Shared Sub SavePaymentStatus(ByVal o As Orders.Order)
            Db.Execute("UPDATE bvc_Order SET PaymentStatus = @p0 WHERE ID = @p1", CInt(o.PaymentStatus), o.ID)
        End Sub

    End Class

End Namespace
