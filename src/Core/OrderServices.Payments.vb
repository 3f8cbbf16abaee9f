Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Records a card authorization on the order's master payment, the payment method record
        ''' found by FindPaymentMethodIndex, when that is a card: it takes the authorization's
        ''' amount, card, transaction number, response code and note and is marked
        ''' AuthorizationOnly, so no row of its own is added to the order's payments. An order whose
        ''' payment method is not a card gets the authorization as a new card payment marked
        ''' AuthorizationOnly. p gets the ID of the record that holds it.
        ''' </summary>
        Public Shared Function UpdateMasterPaymentAuthorization(ByRef p As Orders.OrderPayment) As Boolean
            If p Is Nothing Then Return False
            Dim o As Orders.Order = GetExistingOrder(p.OrderID)
            If o Is Nothing Then Return False
            p.AuthorizationOnly = True
            Dim index As Integer = FindPaymentMethodIndex(o)
            If index >= 0 AndAlso index < o.Payments.Length AndAlso o.Payments(index).PaymentMethod = Interfaces.PaymentMethod.CreditCard Then
                Dim master As Orders.OrderPayment = o.Payments(index)
                p.ID = master.ID
                p.PaymentType = master.PaymentType
                Return Db.Execute("UPDATE bvc_OrderPayment SET Amount = @p0, AuditDate = @p1, CreditCardNumber = @p2, CreditCardType = @p3, CreditCardExpMonth = @p4, CreditCardExpYear = @p5, " & _
                    "CreditCardHolder = @p6, AuthorizationOnly = 1, TransactionReferenceNumber = @p7, TransactionResponseCode = @p8, Note = @p9 WHERE ID = @p10", _
                    p.Amount, p.AuditDate, p.CreditCardNumber & "", CInt(p.CreditCardType), p.CreditCardExpMonth, p.CreditCardExpYear, _
                    p.CreditCardHolder & "", p.TransactionReferenceNumber & "", p.TransactionResponseCode & "", p.Note & "", p.ID) > 0
            End If
            p.PaymentMethod = Interfaces.PaymentMethod.CreditCard
            p.PaymentType = Interfaces.PaymentRecordType.Payment
            Return OrderPayments.CreateNew(p)
        End Function

        ''' <summary>
        ''' Issues the gift certificates the order bought (GiftCertificates.
        ''' GenerateGiftCertificatesForOrder) once the order is paid: when its payment status is
        ''' Paid and none of its certificates has been issued yet, so that an order paid again
        ''' after a payment was deleted does not issue them twice.
        ''' </summary>
        Public Shared Sub GenerateGiftCertificatesWhenPaid(ByVal orderID As Integer)
            Dim o As Orders.Order = GetExistingOrder(orderID)
            If o Is Nothing OrElse o.PaymentStatus <> Orders.OrderPaymentStatus.Paid Then Exit Sub
            If PaymentServices.GiftCertificates.SelectByOrderID(orderID).Rows.Count > 0 Then Exit Sub
            PaymentServices.GiftCertificates.GenerateGiftCertificatesForOrder(o)
        End Sub

        Partial Public Class OrderPayments

            ''' <summary>
            ''' Deletes the payment record with that ID; False when there is none.
            ''' </summary>
            Public Shared Function Delete(ByVal paymentID As Integer) As Boolean
                Return Db.Execute("DELETE FROM bvc_OrderPayment WHERE ID = @p0", paymentID) > 0
            End Function

            ''' <summary>
            ''' The payment record with that ID, or Nothing.
            ''' </summary>
            Public Shared Function GetPaymentByID(ByVal paymentID As Integer) As Orders.OrderPayment
                Dim r As DataRow = Db.GetRow("SELECT " & Columns & " FROM bvc_OrderPayment WHERE ID = @p0", paymentID)
                If r Is Nothing Then Return Nothing
                Return FromRow(r)
            End Function

            ''' <summary>
            ''' Stores the payment record as it is. False when there is no such record.
            ''' </summary>
            Public Shared Function Update(ByRef op As Orders.OrderPayment) As Boolean
                If op Is Nothing Then Return False
                Return Db.Execute("UPDATE bvc_OrderPayment SET OrderID = @p0, Amount = @p1, AuditDate = @p2, PaymentMethod = @p3, PaymentType = @p4, CreditCardNumber = @p5, CreditCardType = @p6, CreditCardExpMonth = @p7, CreditCardExpYear = @p8, CreditCardHolder = @p9, " & _
                    "GiftCertificateNumber = @p10, PurchaseOrderNumber = @p11, CheckNumber = @p12, AuthorizationOnly = @p13, TransactionReferenceNumber = @p14, TransactionResponseCode = @p15, Note = @p16 WHERE ID = @p17", _
                    op.OrderID, op.Amount, op.AuditDate, CInt(op.PaymentMethod), CInt(op.PaymentType), op.CreditCardNumber & "", CInt(op.CreditCardType), op.CreditCardExpMonth, op.CreditCardExpYear, op.CreditCardHolder & "", _
                    op.GiftCertificateNumber & "", op.PurchaseOrderNumber & "", op.CheckNumber & "", If(op.AuthorizationOnly, 1, 0), op.TransactionReferenceNumber & "", op.TransactionResponseCode & "", op.Note & "", op.ID) > 0
            End Function

        End Class

    End Class

End Namespace
