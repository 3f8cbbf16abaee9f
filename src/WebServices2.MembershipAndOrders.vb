Imports TorriTra.IXNOTRO.Core
Imports System.Web.Services

Partial Public Class WebServices2
    Inherits System.Web.Services.WebService

#Region " Discounting Services Library Calls - begin "
#Region " Discounts - begin "

    ''' <summary>
    ''' Exposes discount, membership and order operations as SOAP web methods, each a thin wrapper
    ''' that checks the caller's token and only then forwards its arguments unchanged to the
    ''' matching DiscountingServices, MembershipServices or OrderServices call. Discount methods
    ''' require StoreAdmin, membership methods SystemAdmin, and order methods
    ''' Security.RolePermission.Anything; MembershipServices_Login is the one method without a
    ''' check, since it hands out the token the others expect. A failed check marks the ByRef token
    ''' as rejected and returns a fixed fallback value instead of calling the library, so clients
    ''' read TokenRejected on the returned token to tell a refusal from an ordinary result.
    ''' </summary>
    <WebMethod()> Public Function DiscountingServices_Discounts_Update( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef d As Discounting.Discount _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            Return DiscountingServices.Discounts.Update(d)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every guarded method below follows the same shape: check the token, then either forward the
    ''' call or flag the token and return a fallback. A change to that contract must therefore be
    ''' repeated in each method.
    ''' </summary>
    <WebMethod()> Public Function DiscountingServices_Discounts_Delete( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal discountID As Int32 _
        ) As Boolean
        ' Only the token's TokenID is passed to the permission check; no other field of the token
        ' object the client sends is consulted here.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            Return DiscountingServices.Discounts.Delete(discountID)
        Else
            ' Because token is ByRef, an ASMX web service serializes its updated value back in the
            ' SOAP response, which is how the client learns of the refusal. Nothing in this class
            ' ever resets TokenRejected to False.
            token.TokenRejected = True
            ' A completed call can also return False, so the return value alone does not show
            ' whether the token was refused; only TokenRejected does.
            Return False
        End If
    End Function

    <WebMethod()> Public Function DiscountingServices_Discounts_GetProductsForDiscount( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal discountID As Int32 _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            ' The library result is unwrapped through its DataSet property because this web method
            ' is declared to return a DataSet.
            Return DiscountingServices.Discounts.GetProductsForDiscount(discountID).DataSet
        Else
            token.TokenRejected = True
            ' On refusal a new empty DataSet is returned rather than Nothing, so a client can walk
            ' its Tables collection (count 0) without a null check.
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Product identifiers travel as String and discount identifiers as Int32, the same pair and
    ''' order that RemoveProductFromDiscount below also takes.
    ''' </summary>
    <WebMethod()> Public Function DiscountingServices_Discounts_AddProductToDiscount( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal productID As String, _
        ByVal discountID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            Return DiscountingServices.Discounts.AddProductToDiscount(productID, discountID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function DiscountingServices_Discounts_RemoveProductFromDiscount( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal productID As String, _
        ByVal discountID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            Return DiscountingServices.Discounts.RemoveProductFromDiscount(productID, discountID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function DiscountingServices_Discounts_GetUseageCountForCoupon( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal couponCode As String, _
        ByVal userID As Int32 _
        ) As Int32
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            ' couponCode and userID are forwarded unchanged; the count comes entirely from the
            ' library call.
            Return DiscountingServices.Discounts.GetUseageCountForCoupon(couponCode, userID)
        Else
            token.TokenRejected = True
            ' -1 is returned on refusal, which a caller can tell apart from any non-negative count
            ' even without reading TokenRejected.
            Return -1
        End If
    End Function

    ''' <summary>
    ''' o is ByRef, so any change the library call makes to the order is sent back to the client in
    ''' the response alongside the returned Decimal.
    ''' </summary>
    <WebMethod()> Public Function DiscountingServices_CalculateDiscountsForShipping( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal baseShipCost As Decimal, _
        ByRef o As TorriTra.IXNOTRO.Core.Orders.Order, _
        ByVal shipMethodID As Int32 _
        ) As Decimal
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.StoreAdmin) Then
            Return DiscountingServices.Discounts.CalculateDiscountsForShipping(baseShipCost, o, shipMethodID)
        Else
            token.TokenRejected = True
            ' -1 is the refusal value here. Because the result is a Decimal amount, callers should
            ' test TokenRejected instead of comparing the amount with -1.
            Return -1
        End If
    End Function

#End Region
#End Region

#Region " Membership Services Library Calls - begin "

    ''' <summary>
    ''' This method is unguarded and takes no token parameter, since it is how a client obtains a
    ''' token. The credentials go straight to GenerateAuthenticationToken, and the token returned is
    ''' what the client passes to every guarded method.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_Login( _
        ByVal username As String, _
        ByVal password As String _
        ) As Membership.AuthenticationToken
        Return MembershipServices.GenerateAuthenticationToken(username, password)
    End Function

    ''' <summary>
    ''' From here to the end of the membership region, every method checks for SystemAdmin rather
    ''' than the StoreAdmin used by the discount methods. Whether a given token satisfies either one
    ''' is decided by IsWebServiceTokenValidForPermission.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_CreateUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String, _
        ByVal password As String _
        ) As Membership.UserAccount
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.CreateUser(username, password)
        Else
            token.TokenRejected = True
            ' Nothing on refusal means the client gets no account object, so a caller must check
            ' TokenRejected before reading any member of the result.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' This has its own web method name instead of overloading MembershipServices_CreateUser,
    ''' because each operation an ASMX service exposes needs a distinct name. Both forward to
    ''' MembershipServices.CreateUser and differ only in the extra email and name arguments.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_CreateUserWithName( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String, _
        ByVal password As String, _
        ByVal email As String, _
        ByVal firstName As String, _
        ByVal lastName As String _
        ) As Membership.UserAccount
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.CreateUser(username, password, email, firstName, lastName)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Deletion is offered both by username here and by numeric ID in the next method, each behind
    ''' the same SystemAdmin check.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_DeleteUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.DeleteUser(username)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_DeleteUserByID( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal userID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.DeleteUserByID(userID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function
    ''' <summary>
    ''' length is passed through as given; this wrapper does not check its range.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_GeneratePassword( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal length As Integer _
        ) As String
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GeneratePassword(length)
        Else
            token.TokenRejected = True
            ' String.Empty on refusal means an empty result may come from a rejected token rather
            ' than from the generator, so check TokenRejected.
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' This verifies a second set of credentials on behalf of an already authorised caller. Unlike
    ''' Login, it returns only a Boolean and issues no token.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_AuthenticateUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String, _
        ByVal password As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.AuthenticateUser(username, password)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' matchUser is the account object as deserialized from the request, not one loaded from
    ''' storage by this method.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_DoPasswordsMatch( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal trialpassword As String, _
        ByVal matchUser As Membership.UserAccount _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.DoPasswordsMatch(trialpassword, matchUser)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The three lookups that follow search by username, e-mail and ID. In each, a Nothing result
    ''' alone does not show whether the token was refused.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_GetUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String _
        ) As Membership.UserAccount
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GetUser(username)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_GetUserByEmail( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal email As String _
        ) As Membership.UserAccount
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GetUserByEmail(email)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_GetUserByID( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal userID As Int32 _
        ) As Membership.UserAccount
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GetUserByID(userID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' As a Sub, this method reports refusal only through TokenRejected on the returned token. A
    ''' client that ignores the flag cannot tell that the update was skipped.
    ''' </summary>
    <WebMethod()> Public Sub MembershipServices_UpdateUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal user As Membership.UserAccount _
        )
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            MembershipServices.UpdateUser(user)
        Else
            token.TokenRejected = True
        End If
    End Sub

    <WebMethod()> Public Function MembershipServices_ListAllUsers( _
        ByRef token As Membership.AuthenticationToken _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' The ListAllUsers result is returned as is, without the .DataSet unwrapping used by
            ' ListAllUsersAlphabetical below.
            Return MembershipServices.ListAllUsers
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_ListAllUsersAlphabetical( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal startCharacter As String, _
        ByVal endCharacter As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' startCharacter and endCharacter are forwarded unchanged to bound the listing; the
            ' result is unwrapped through its DataSet property.
            Return MembershipServices.ListAllUsersAlphabetical(startCharacter, endCharacter).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Refusal returns Nothing rather than an empty array, so callers must null-check the result
    ''' before reading its Length.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_ListAllUsersAlphabeticalCount( _
        ByRef token As Membership.AuthenticationToken _
        ) As Int32()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.ListAllUsersAlphabeticalCount()
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' This makes the same library call as Login, but only after the caller's own token passes the
    ''' SystemAdmin check, so an authorised caller can obtain a token for another set of
    ''' credentials.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_GenerateAuthenticationToken( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String, _
        ByVal password As String _
        ) As Membership.AuthenticationToken
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GenerateAuthenticationToken(username, password)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The caller's token is checked first; the token under test is the separate tokenID string and
    ''' plays no part in authorising the call.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_IsTokenValid( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal tokenID As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.IsTokenValid(tokenID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Two tokens are involved here: token authorises the call and t is the one examined. t is
    ''' ByRef, so any change the library makes to it returns to the client.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_IsThisTokenValid( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef t As Membership.AuthenticationToken _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.IsThisTokenValid(t)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_GetToken( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal tokenID As String _
        ) As Membership.AuthenticationToken
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' The token is looked up by its ID string; on refusal Nothing comes back instead.
            Return MembershipServices.GetToken(tokenID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A wish list can be fetched by username here or by account object in the next method. Both
    ''' unwrap the library result through its DataSet property.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_GetWishListForUserByUsername( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GetWishListForUser(username).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_GetWishListForUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef u As Membership.UserAccount _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.GetWishListForUser(u).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Adding and removing wish-list items each come in two forms, by user ID and by account
    ''' object. Each form needs its own web method name, and every form passes the product ID as a
    ''' String.
    ''' </summary>
    <WebMethod()> Public Function MembershipServices_WishListAddByUserID( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal userID As Int32, _
        ByVal productID As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.WishListAdd(userID, productID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_WishListAdd( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef u As Membership.UserAccount, _
        ByVal productID As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' u is ByRef, so any change the library call makes to the account travels back in the
            ' response.
            Return MembershipServices.WishListAdd(u, productID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_WishListRemoveByUserID( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal userID As Int32, _
        ByVal productID As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.WishListRemove(userID, productID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_WishListRemove( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef u As Membership.UserAccount, _
        ByVal productID As String _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' As with WishListAdd, only TokenRejected separates a refused call from a removal that
            ' returned False.
            Return MembershipServices.WishListRemove(u, productID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_SearchForUsersByUsername( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal keyword As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            ' The second argument is fixed at 0, so callers of this web method cannot choose it.
            ' The e-mail, first-name and last-name searches below pass the same 0.
            Return MembershipServices.SearchForUsersByUsername(keyword, 0)
        Else
            token.TokenRejected = True
            ' An empty DataSet is returned on refusal, as in the other DataSet-returning methods.
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_SearchForUsersByEmail( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal keyword As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.SearchForUsersByEmail(keyword, 0)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_SearchForUsersByFirstName( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal keyword As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.SearchForUsersByFirstName(keyword, 0)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function MembershipServices_SearchForUsersByLastName( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal keyword As String _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SystemAdmin) Then
            Return MembershipServices.SearchForUsersByLastName(keyword, 0)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

#End Region

#Region " Order Services Library Calls - begin "

    ''' <summary>
    ''' Every order method passes Security.RolePermission.Anything instead of an admin role. Which
    ''' tokens that accepts is decided inside IsWebServiceTokenValidForPermission, not in this
    ''' class.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_GetNewOrder( _
        ByRef token As Membership.AuthenticationToken _
        ) As Orders.Order
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            ' GetNewOrder takes no arguments from the client; the order returned is built entirely
            ' by the library.
            Return OrderServices.GetNewOrder
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    <WebMethod()> Public Function OrderServices_GetExistingOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal orderID As Int32 _
        ) As TorriTra.IXNOTRO.Core.Orders.Order
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.GetExistingOrder(orderID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    <WebMethod()> Public Function OrderServices_GetLastCartIDForUser( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal userID As Int32 _
        ) As Int32
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.GetLastCartIDForUser(userID)
        Else
            token.TokenRejected = True
            ' -1 is returned on refusal in place of a cart ID.
            Return -1
        End If
    End Function

    ''' <summary>
    ''' itemToAdd is ByVal, so any change the library makes to the item is not sent back to the
    ''' client. Only the Boolean result returns.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_AddItemToCart( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal itemToAdd As Orders.OrderItem, _
        ByVal orderID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.AddItemToCart(itemToAdd, orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Orders can be deleted by object here or by ID in the next method. Both reach
    ''' OrderServices.DeleteOrder overloads but are exposed under different web method names.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_DeleteOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef o As Orders.Order _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.DeleteOrder(o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function OrderServices_DeleteOrderByID( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal orderID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.DeleteOrder(orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' SaveOrder and SaveOrderWithoutCalculation both take the order ByRef, so whatever the library
    ''' leaves in o after saving is what the client gets back. The two differ only in which library
    ''' method they call.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_SaveOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef o As Orders.Order _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.SaveOrder(o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function OrderServices_SaveOrderWithoutCalculation( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef o As Orders.Order _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.SaveOrderWithoutCalculation(o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function OrderServices_GetOrderStatusCodes( _
        ByRef token As Membership.AuthenticationToken _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            ' The status codes are unwrapped through the library result's DataSet property,
            ' matching the declared DataSet return type.
            Return OrderServices.GetOrderStatusCodes.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The coupon is applied by order ID rather than by an order object, so no updated order comes
    ''' back; callers re-fetch the order to see its effect.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_AddCouponToOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal couponCode As String, _
        ByVal orderID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.AddCouponToOrder(couponCode, orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function OrderServices_RemoveCouponFromOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal couponCode As String, _
        ByVal orderID As Int32 _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.RemoveCouponFromOrder(couponCode, orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both the payment and the order are ByRef and are passed to the library in that order,
    ''' payment first. Any change made to either one is returned to the client.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_SetSinglePaymentMethodForOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef op As TorriTra.IXNOTRO.Core.Orders.OrderPayment, _
        ByRef o As TorriTra.IXNOTRO.Core.Orders.Order _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.SetSinglePaymentMethodForOrder(op, o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The order is ByRef, so any keys or fields the library sets on it are returned to the client
    ''' with the Boolean.
    ''' </summary>
    <WebMethod()> Public Function OrderServices_GenerateDownloadKeysForOrder( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef o As Orders.Order _
        ) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.GenerateDownloadKeysForOrder(o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    <WebMethod()> Public Function OrderServices_FindUnpaidOrders( _
        ByRef token As Membership.AuthenticationToken _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            ' Unpaid and unshipped orders are both returned through the library result's DataSet
            ' property, with an empty DataSet on refusal.
            Return OrderServices.FindUnpaidOrders.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    <WebMethod()> Public Function OrderServices_FindUnshippedOrders( _
        ByRef token As Membership.AuthenticationToken _
        ) As System.Data.DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.FindUnshippedOrders.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The cart for username is merged into the order numbered toOrderID. As a Sub, this method
    ''' signals refusal only through TokenRejected.
    ''' </summary>
    <WebMethod()> Public Sub OrderServices_MergeCarts( _
        ByRef token As Membership.AuthenticationToken, _
        ByVal username As String, _
        ByVal toOrderID As Int32 _
        )
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            OrderServices.MergeCarts(username, toOrderID)
        Else
            token.TokenRejected = True
        End If
    End Sub

    <WebMethod()> Public Function OrderServices_FindPaymentMethodIndex( _
        ByRef token As Membership.AuthenticationToken, _
        ByRef o As Orders.Order _
        ) As Int32
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return OrderServices.FindPaymentMethodIndex(o)
        Else
            token.TokenRejected = True
            ' -1 is returned on refusal in place of an index, so callers should check
            ' TokenRejected before using the value.
            Return -1
        End If
    End Function

#End Region

End Class
