Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Orders and carts: loading them, and clearing out what the store no longer needs.
    ''' </summary>
    Partial Public Class OrderServices

        Public Shared Function GetExistingOrder(ByVal orderID As Integer) As Orders.Order
            Return Orders.Order.Load(orderID)
        End Function

        Public Class OrderCleanUp

            ''' <summary>
            ''' Deletes carts (orders never placed) untouched for more than CleanUpCartDays.
            ''' </summary>
            Public Shared Sub CleanUpCarts()
                Dim cutoff As Date = Now.AddDays(-WebAppSettings.CleanUpCartDays)
                Db.Execute("DELETE l FROM bvc_LineItem l JOIN bvc_Order o ON o.ID = l.OrderID WHERE o.IsPlaced = 0 AND o.LastUpdated < @p0", cutoff)
                Db.Execute("DELETE FROM bvc_Order WHERE IsPlaced = 0 AND LastUpdated < @p0", cutoff)
            End Sub

            ''' <summary>
            ''' Blanks the card numbers of orders placed more than CleanUpCCDays ago.
            ''' </summary>
            Public Shared Sub CleanUpCreditCardNumbers()
                Db.Execute("UPDATE bvc_Order SET CreditCardNumber = '' WHERE IsPlaced = 1 AND OrderDate < @p0", Now.AddDays(-WebAppSettings.CleanUpCCDays))
                Db.Execute("UPDATE bvc_OrderPayment p JOIN bvc_Order o ON o.ID = p.OrderID SET p.CreditCardNumber = '' WHERE o.IsPlaced = 1 AND o.OrderDate < @p0", Now.AddDays(-WebAppSettings.CleanUpCCDays))
            End Sub

        End Class

    End Class

End Namespace
