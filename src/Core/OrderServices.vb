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
            ''' Deletes the user's carts other than CurrentCartID, as CleanUpOldCartsForUserByUserID
            ''' does. Nothing happens when there is no such user.
            ''' </summary>
            Public Shared Sub CleanUpOldCartsForUser(ByVal username As String, ByVal CurrentCartID As Integer)
                Dim u As Membership.UserAccount = MembershipServices.GetUser(username)
                If u IsNot Nothing Then CleanUpOldCartsForUserByUserID(u.ID, CurrentCartID)
            End Sub

            ''' <summary>
            ''' Deletes the user's carts (orders not placed) other than the cart CurrentCartID. Their
            ''' lines give back the stock the cart took (unless strict inventory is disabled, as the
            ''' cart then took none). Visitors' carts (user 0) belong to no user and are left alone.
            ''' </summary>
            Public Shared Sub CleanUpOldCartsForUserByUserID(ByVal userID As Integer, ByVal CurrentCartID As Integer)
                If userID <= 0 Then Exit Sub
                For Each cart As DataRow In Db.GetTable("SELECT ID FROM bvc_Order WHERE IsPlaced = 0 AND UserID = @p0 AND ID <> @p1", userID, CurrentCartID).Rows
                    For Each line As DataRow In Db.GetTable("SELECT ID FROM bvc_LineItem WHERE OrderID = @p0", cart("ID")).Rows
                        OrderItems.Delete(CInt(line("ID")), Not WebAppSettings.DisableStrictInventory)
                    Next
                    DeleteOrder(GetExistingOrder(CInt(cart("ID"))))
                Next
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
