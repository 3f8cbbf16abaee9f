Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class ShippingServices

        ''' <summary>
        ''' Takes the chosen shipping method and its charges off the order and stores that, so that
        ''' checkout quotes shipping for the cart as it is now.
        ''' </summary>
        Public Shared Sub ClearAllShippingMethodsFromOrder(ByVal order As Orders.Order)
            If order Is Nothing Then Exit Sub
            order.ClearShipping()
            Db.Execute("UPDATE bvc_Order SET ShippingMethodID = 0, ShippingMethodName = '', ShippingTotal = 0, HandlingFee = 0, ShippingDiscountsTotal = 0, GrandTotal = @p0, LastUpdated = @p1 WHERE ID = @p2", order.GrandTotal, DateTime.Now, order.ID)
        End Sub

    End Class

End Namespace
