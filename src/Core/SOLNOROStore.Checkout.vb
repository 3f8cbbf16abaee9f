Namespace TorriTra.IXNOTRO.Core

    Partial Public Class SOLNOROStore

        ''' <summary>
        ''' Sends the shopper on to the checkout step that comes next: a shopper who is not signed
        ''' in to the checkout login; a signed-in one, whose cart is made theirs, to the address
        ''' step. Ends the response.
        ''' </summary>
        Public Shared Sub RunCheckout()
            Dim context As HttpContext = HttpContext.Current
            If Not IsUserAuthenticated() Then
                context.Response.Redirect(WebAppSettings.CheckoutRoot & "Checkout_Login.aspx")
            Else
                Dim u As Membership.UserAccount = GetCurrentUser()
                Dim cart As Orders.Order = GetCurrentShoppingCart()
                If cart IsNot Nothing AndAlso (cart.UserID <> u.ID OrElse cart.UserName <> u.UserName) Then
                    cart.UserID = u.ID
                    cart.UserName = u.UserName
                    cart.SaveCheckout()
                End If
                context.Response.Redirect(WebAppSettings.CheckoutRoot & "Checkout_Address.aspx")
            End If
        End Sub

        ''' <summary>
        ''' Places the session's cart (OrderServices.PlaceOrder, with the card's security code the
        ''' payment step kept in Session("CVV")), which then is no longer the session's cart. The
        ''' placed order, or Nothing, with message telling why, when it was not placed.
        ''' </summary>
        Public Shared Function PlaceCurrentOrder(ByRef message As String) As Orders.Order
            Dim cart As Orders.Order = GetCurrentShoppingCart()
            If Not OrderServices.PlaceOrder(cart, TryCast(Session("CVV"), String), message) Then Return Nothing
            Session.Remove("cartID")
            Session.Remove("CVV")
            Return OrderServices.GetExistingOrder(cart.ID)
        End Function

    End Class

End Namespace
