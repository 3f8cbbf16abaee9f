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

    End Class

End Namespace
