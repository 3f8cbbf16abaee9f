' Exposes order, order-note, payment, order-item, cart clean-up, gift-certificate, reporting and
' role operations as SOAP web methods, compiled in only when the EnableBVWebServices constant
' equals "True". Every method has the same shape. It checks the caller's token ID against one role
' permission, passes its arguments unchanged to the matching core service call if the check
' succeeds, and otherwise sets token.TokenRejected and returns a neutral value. The token is
' passed ByRef, so the rejection flag travels back in the SOAP response alongside the return
' value. No state is kept between calls: each request is authorized on its own from the token ID
' it carries.
#If EnableBVWebServices = "True" Then
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Data
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Payment
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Interfaces
Imports BVSoftware.UPS.OnlineTools
Imports TorriTra.IXNOTRO.Core.Marketing
Imports TorriTra.IXNOTRO.Shipping
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Handling

Partial Public Class WebServices2
    Inherits System.Web.Services.WebService


    ''' <summary>
    ''' Returns the display text for an order status code. The permission check runs before anything
    ''' else, so a refused token never reaches the core service. On refusal the client gets an empty
    ''' string, which looks the same as a code that translates to empty text; TokenRejected is the
    ''' only way to tell the two apart.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_TranslateStatusCodeToString(ByRef token As AuthenticationToken, ByVal s As OrderStatusCode) As String
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.TranslateStatusCodeToString(s)
        Else
            ' Setting this flag is the only sign of refusal a client receives. It works because
            ' the ByRef token is serialized back in the response, not just read from the request.
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same gate and empty-string fallback as the status-code translation, applied to payment
    ''' status values.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_TranslatePaymentStatusCodeToString(ByRef token As AuthenticationToken, ByVal p As OrderPaymentStatus) As String
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.TranslatePaymentStatusCodeToString(p)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same gate and empty-string fallback, applied to payment method values.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_TranslatePaymentMethodCodeToString(ByRef token As AuthenticationToken, ByVal pm As PaymentMethod) As String
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.TranslatePaymentMethodCodeToString(pm)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The order is ByRef, so any merging the core service does to its items is sent back to the
    ''' client as the updated order. If the token is refused, nothing touches the order, and it
    ''' returns exactly as sent with only TokenRejected set.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_MergeIdenticalItems(ByRef token As AuthenticationToken, ByRef o As Order)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.MergeIdenticalItems(o)
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' Updates by order ID, so the client needs no copy of the Order object. The core Boolean is
    ''' returned as is, but False is also the refusal value. A client must therefore check
    ''' TokenRejected to tell a failed update from a refused call.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_UpdateOrderStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer, ByVal status As OrderStatusCode) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(orderID, status)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same ID-based pattern as the order status update, applied to payment status; False again
    ''' covers both failure and refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_UpdateOrderPaymentStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer, ByVal paymentStatus As OrderPaymentStatus) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(orderID, paymentStatus)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same ID-based pattern, applied to shipping status, with the same False ambiguity on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_UpdateOrderShippingStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer, ByVal shippingStatus As OrderShippingStatus) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(orderID, shippingStatus)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The payment is ByRef, so any changes the core service makes to it come back to the client
    ''' with the result. On refusal the payment is returned untouched and False is the result.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_UpdateMasterPaymentAuthorization(ByRef token As AuthenticationToken, ByRef p As OrderPayment)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.UpdateMasterPaymentAuthorization(p)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes the order ID to the shipping-status evaluation and returns its Boolean. False means
    ''' either a False result or a refused token.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_EvaluateOrderShippingStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderShippingStatus(orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same as the shipping evaluation, for payment status.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_EvaluateOrderPaymentStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderPaymentStatus(orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same as the shipping evaluation, for the order's complete status.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_EvaluateOrderCompleteStatus(ByRef token As AuthenticationToken, ByVal orderID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderCompleteStatus(orderID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes every search filter through untouched; status and paymentStatus go on as plain
    ''' integers with no enum check here. The reply is the table's DataSet property, which is the
    ''' set the table belongs to. So the client receives that whole set, or Nothing if the table
    ''' belongs to none. A refused call instead returns a fresh DataSet with no tables.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_PowerSearch(ByRef token As AuthenticationToken, ByVal keyword As String, ByVal status As Integer, ByVal paymentStatus As Integer, ByVal startDate As Date, ByVal endDate As Date) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.PowerSearch(keyword, status, paymentStatus, startDate, endDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Both dates are ByRef here and in the core call, so whatever the core service writes into
    ''' startDate and endDate is serialized back to the client. On refusal the dates come back
    ''' exactly as the client sent them, so check TokenRejected before trusting them as a computed
    ''' range.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_SetDateRangeFromCurrentTime(ByRef token As AuthenticationToken, ByRef startDate As Date, ByRef endDate As Date, ByVal d As OrderSearchDateRange)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.SetDateRangeFromCurrentTime(startDate, endDate, d)
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' The result table is held in a local before its DataSet is returned. The outcome is the same
    ''' as the one-line form the other searches use, including Nothing when the table belongs to no
    ''' set.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderManagerSearch2(ByRef token As AuthenticationToken, ByVal m As OrderSearchMode, ByVal d As OrderSearchDateRange) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Dim dt As DataTable = TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.OrderManagerSearch2(m, d)
            Return dt.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Looks up orders for the day given by startDate and returns the owning DataSet of the result
    ''' table; refusal yields an empty DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_FindOrdersForDay(ByRef token As AuthenticationToken, ByVal startDate As DateTime) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.FindOrdersForDay(startDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The coupon code is passed on as given, with no trimming or case change here.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_FindOrdersByCoupon(ByRef token As AuthenticationToken, ByVal sCouponCode As String) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.FindOrdersByCoupon(sCouponCode).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns the core total as a Double. The refusal value 0.0 looks the same as a coupon whose
    ''' orders total zero, so TokenRejected decides which it is.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_OrderTotalByCoupon(ByRef token As AuthenticationToken, ByVal sCouponCode As String) As Double
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.OrderTotalByCoupon(sCouponCode)
        Else
            token.TokenRejected = True
            Return 0.0
        End If
    End Function

    ''' <summary>
    ''' Records, StartDate and EndDate arrive as strings and no parsing or validation happens in
    ''' this method. Their format is whatever the core affiliate search accepts.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_FindOrdersByAffiliate(ByRef token As AuthenticationToken, ByVal iAffiliateID As Integer, ByVal Records As String, ByVal StartDate As String, ByVal EndDate As String) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.FindOrdersByAffiliate(iAffiliateID, Records, StartDate, EndDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Month and year are also passed through as unparsed strings. An empty DataSet comes back on
    ''' refusal, which looks like a month with no orders.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_GetMonthlyOrders(ByRef token As AuthenticationToken, ByVal sMonth As String, ByVal sYear As String) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.GetMonthlyOrders(sMonth, sYear).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns the orders for one user ID, using the owning DataSet of the core result table.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderHistory_GetOrdersForUser(ByRef token As AuthenticationToken, ByVal userID As Integer) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.GetOrdersForUser(userID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Unlike the neighbouring searches, the core result is returned directly rather than through a
    ''' table's DataSet property. A refused call still gets an empty DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_FindOrdersAfterID(ByRef token As AuthenticationToken, ByVal lastOrderID As Integer) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.FindOrdersAfterID(lastOrderID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Passes both order IDs to the core range lookup in the order given; neither their order nor
    ''' their sign is checked here.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_FindOrderRange(ByRef token As AuthenticationToken, ByVal startOrderID As Integer, ByVal endOrderID As Integer) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.FindOrderRange(startOrderID, endOrderID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns the note object from the core lookup. Nothing is the refusal value, so check
    ''' TokenRejected before using the note.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderNotes_GetNoteByID(ByRef token As AuthenticationToken, ByVal noteID As Integer) As OrderNote
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.GetNoteByID(noteID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The note is ByRef, so any changes the core CreateNew makes to it are returned to the client
    ''' along with the Boolean result.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderNotes_CreateNew(ByRef token As AuthenticationToken, ByRef n As OrderNote) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.CreateNew(n)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same ByRef round trip as note creation. False covers both a failed update and a refused
    ''' token.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderNotes_Update(ByRef token As AuthenticationToken, ByRef n As OrderNote) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.Update(n)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes by note ID only, so the client need not send the note itself.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderNotes_Delete(ByRef token As AuthenticationToken, ByVal noteID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.Delete(noteID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the payment object from the core lookup, or Nothing when the token is refused.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderPayments_GetPaymentByID(ByRef token As AuthenticationToken, ByVal paymentID As Integer) As OrderPayment
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.GetPaymentByID(paymentID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The payment is ByRef, so any values the core CreateNew sets on it come back to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderPayments_CreateNew(ByRef token As AuthenticationToken, ByRef op As OrderPayment) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(op)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same ByRef round trip as payment creation, returning the core Boolean or False on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderPayments_Update(ByRef token As AuthenticationToken, ByRef op As OrderPayment) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.Update(op)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a payment by ID; False is returned both for a failed delete and for a refused token.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderPayments_Delete(ByRef token As AuthenticationToken, ByVal paymentID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.Delete(paymentID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The item is ByRef, so any changes the core CreateNew makes to it are sent back to the
    ''' client.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderItems_CreateNew(ByRef token As AuthenticationToken, ByRef oi As OrderItem) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.CreateNew(oi)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the order item from the core lookup, or Nothing on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderItems_GetByID(ByRef token As AuthenticationToken, ByVal orderItemID As Integer) As OrderItem
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.GetByID(orderItemID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same ByRef round trip as item creation, returning the core Boolean or False on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderItems_Update(ByRef token As AuthenticationToken, ByRef oi As OrderItem) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.Update(oi)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The only method here with a branch beyond the token check. The second argument to Delete is
    ''' the inverse of the DisableStrictInventory setting.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderItems_Delete(ByRef token As AuthenticationToken, ByVal orderItemID As Integer) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            ' With DisableStrictInventory False, the condition is true and Delete gets True. With
            ' it True, the Else branch passes False. The client cannot choose this value; it comes
            ' from the application setting read at call time.
            If Not TorriTra.IXNOTRO.Core.WebAppSettings.DisableStrictInventory Then
                Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.Delete(orderItemID, True)
            Else
                Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.Delete(orderItemID, False)
            End If
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Takes no input beyond the token and returns the owning DataSet of the core status-code
    ''' table.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_OrderItems_GetStatusCodes(ByRef token As AuthenticationToken) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.GetStatusCodes.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The item is ByRef, so any changes the core service makes to it return to the client along
    ''' with the SKU text. An empty string is the refusal value.
    ''' </summary>
    <WebMethod()> _
    Public Function OrderServices_GetDisplaySKUForItem(ByRef token As AuthenticationToken, ByRef oi As OrderItem) As String
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.OrderServices.OrderItems.GetDisplaySKUForItem(oi)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' As a Sub it returns nothing, so TokenRejected is the only feedback the client gets. The core
    ''' clean-up runs with no arguments from the caller.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_OrderCleanUp_CleanUpCarts(ByRef token As AuthenticationToken)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.OrderCleanUp.CleanUpCarts()
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' Passes the username and the current cart ID to the core clean-up. Which carts are kept or
    ''' removed is decided there, not here.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_OrderCleanUp_CleanUpOldCartsForUser(ByRef token As AuthenticationToken, ByVal username As String, ByVal CurrentCartID As Integer)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.OrderCleanUp.CleanUpOldCartsForUser(username, CurrentCartID)
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the username variant, but identifies the user by numeric ID.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_OrderCleanUp_CleanUpOldCartsForUserByUserID(ByRef token As AuthenticationToken, ByVal userID As Integer, ByVal CurrentCartID As Integer)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.OrderCleanUp.CleanUpOldCartsForUserByUserID(userID, CurrentCartID)
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' Guarded by the same order-level permission as the other order calls, not a separate one.
    ''' TokenRejected is again the only feedback.
    ''' </summary>
    <WebMethod()> _
    Public Sub OrderServices_OrderCleanUp_CleanUpCreditCardNumbers(ByRef token As AuthenticationToken)
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            TorriTra.IXNOTRO.Core.OrderServices.OrderCleanUp.CleanUpCreditCardNumbers()
        Else
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' Passes the amount as a Decimal and the order number to the core service and returns the
    ''' certificate it creates. Nothing is the refusal value, which a client must not read as a
    ''' failed creation without checking the flag.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_CreateNew(ByRef token As AuthenticationToken, ByVal amount As Decimal, ByVal orderNumber As Integer) As Payment.GiftCertificate
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.CreateNew(amount, orderNumber)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The certificate ID is a string passed on as given. Nothing is returned on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_GetCertificate(ByRef token As AuthenticationToken, ByVal certificateID As String) As Payment.GiftCertificate
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.GetCertificate(certificateID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Deletes by certificate ID, returning the core Boolean or False on refusal.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_DeleteCertificate(ByRef token As AuthenticationToken, ByVal certificateID As String) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.DeleteCertificate(certificateID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The certificate is ByRef, so any changes the core update makes to it are serialized back to
    ''' the client.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_UpdateCertificate(ByRef token As AuthenticationToken, ByRef gc As Payment.GiftCertificate) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.UpdateCertificate(gc)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes the certificate ID and a Decimal amount to the core amount-used update. No range or
    ''' sign check on the amount happens here.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_UpdateAmountUsed(ByRef token As AuthenticationToken, ByVal certificateID As String, ByVal amount As Decimal) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.UpdateAmountUsed(certificateID, amount)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The order is ByRef, so any changes the core generation makes to it return to the client with
    ''' the Boolean result.
    ''' </summary>
    <WebMethod()> _
    Public Function PaymentServices_GiftCertificates_GenerateGiftCertificatesForOrder(ByRef token As AuthenticationToken, ByRef o As Order) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.VisitorOrders_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.GenerateGiftCertificatesForOrder(o)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reporting calls check Reports_AllAccess instead of the order permission. A token accepted by
    ''' the order methods can therefore be refused here, and the reverse. Both dates are passed
    ''' through without an ordering check.
    ''' </summary>
    <WebMethod()> _
    Public Function ReportingServices_GetTopCustomers(ByRef token As AuthenticationToken, ByVal startDate As Date, ByVal endDate As Date) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.Reports_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.ReportingServices.GetTopCustomers(startDate, endDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Same permission and date handling as the top-customers report.
    ''' </summary>
    <WebMethod()> _
    Public Function ReportingServices_GetTopProducts(ByRef token As AuthenticationToken, ByVal startDate As Date, ByVal endDate As Date) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.Reports_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.ReportingServices.GetTopProducts(startDate, endDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Role calls check UserProfiles_AllAccess, a third permission separate from both the order and
    ''' the reporting ones.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetAllRoles(ByRef token As AuthenticationToken) As DataSet
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.UserProfiles_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.SecurityServices.Roles.GetAllRoles.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns the core answer for the given role name. False is also the refusal value, so a
    ''' client must check TokenRejected before concluding that a role is absent.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_RoleExists(ByRef token As AuthenticationToken, ByVal roleName As String) As Boolean
        If TorriTra.IXNOTRO.Core.SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.UserProfiles_AllAccess) Then
            Return TorriTra.IXNOTRO.Core.SecurityServices.Roles.RoleExists(roleName)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

End Class
#End If
