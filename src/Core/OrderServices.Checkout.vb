Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Makes the payment the order's one payment method: the order's other received payments,
        ''' gift certificates aside, are removed and this one is stored. The order is then saved, so
        ''' that it holds its totals with what the customer chose.
        ''' </summary>
        Public Shared Function SetSinglePaymentMethodForOrder(ByRef op As Orders.OrderPayment, ByRef o As Orders.Order) As Boolean
            If op Is Nothing OrElse o Is Nothing Then Return False
            Db.Execute("DELETE FROM bvc_OrderPayment WHERE OrderID = @p0 AND PaymentType = @p1 AND PaymentMethod <> @p2", _
                o.ID, CInt(Interfaces.PaymentRecordType.Received), CInt(Interfaces.PaymentMethod.GiftCertificate))
            op.OrderID = o.ID
            Dim created As Boolean = OrderPayments.CreateNew(op)
            o.LoadPayments()
            SaveOrder(o)
            Return created
        End Function

        ''' <summary>
        ''' The payment records of orders (bvc_OrderPayment).
        ''' </summary>
        Public Class OrderPayments

            Friend Const Columns As String = "ID, OrderID, Amount, AuditDate, PaymentMethod, PaymentType, CreditCardNumber, CreditCardType, CreditCardExpMonth, CreditCardExpYear, CreditCardHolder, " & _
                "GiftCertificateNumber, PurchaseOrderNumber, CheckNumber, AuthorizationOnly, TransactionReferenceNumber, TransactionResponseCode, Note"

            ''' <summary>
            ''' Stores the payment as a new record of its order and gives it its new ID.
            ''' </summary>
            Public Shared Function CreateNew(ByRef op As Orders.OrderPayment) As Boolean
                If op Is Nothing Then Return False
                op.ID = Db.Insert("INSERT INTO bvc_OrderPayment (OrderID, Amount, AuditDate, PaymentMethod, PaymentType, CreditCardNumber, CreditCardType, CreditCardExpMonth, CreditCardExpYear, CreditCardHolder, " & _
                    "GiftCertificateNumber, PurchaseOrderNumber, CheckNumber, AuthorizationOnly, TransactionReferenceNumber, TransactionResponseCode, Note) " & _
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16)", _
                    op.OrderID, op.Amount, op.AuditDate, CInt(op.PaymentMethod), CInt(op.PaymentType), op.CreditCardNumber & "", CInt(op.CreditCardType), op.CreditCardExpMonth, op.CreditCardExpYear, op.CreditCardHolder & "", _
                    op.GiftCertificateNumber & "", op.PurchaseOrderNumber & "", op.CheckNumber & "", If(op.AuthorizationOnly, 1, 0), op.TransactionReferenceNumber & "", op.TransactionResponseCode & "", op.Note & "")
                Return op.ID > 0
            End Function

            Friend Shared Function FromRow(ByVal r As DataRow) As Orders.OrderPayment
                Dim op As New Orders.OrderPayment
                op.ID = CInt(r("ID"))
                op.OrderID = CInt(r("OrderID"))
                op.Amount = CDec(r("Amount"))
                op.AuditDate = CDate(r("AuditDate"))
                op.PaymentMethod = CType(CInt(r("PaymentMethod")), Interfaces.PaymentMethod)
                op.PaymentType = CType(CInt(r("PaymentType")), Interfaces.PaymentRecordType)
                op.CreditCardNumber = CStr(r("CreditCardNumber"))
                op.CreditCardType = CType(CInt(r("CreditCardType")), Interfaces.CreditCardType)
                op.CreditCardExpMonth = CInt(r("CreditCardExpMonth"))
                op.CreditCardExpYear = CInt(r("CreditCardExpYear"))
                op.CreditCardHolder = CStr(r("CreditCardHolder"))
                op.GiftCertificateNumber = CStr(r("GiftCertificateNumber"))
                op.PurchaseOrderNumber = CStr(r("PurchaseOrderNumber"))
                op.CheckNumber = CStr(r("CheckNumber"))
                op.AuthorizationOnly = CInt(r("AuthorizationOnly")) <> 0
                op.TransactionReferenceNumber = CStr(r("TransactionReferenceNumber"))
                op.TransactionResponseCode = CStr(r("TransactionResponseCode"))
                op.Note = CStr(r("Note"))
                Return op
            End Function

        End Class

    End Class

End Namespace
