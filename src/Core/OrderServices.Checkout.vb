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
        ''' Places the order (checkout_confirm.aspx). With ChargeAtCheckout the card the customer
        ''' chose is first charged through the selected card processor (Payment.CreditCardTerminal,
        ''' as the admin's card terminal charges) and the charge stored as a payment; a declined
        ''' charge leaves the order a cart and message tells the processor's answer. The placed
        ''' order gets its number (OrderNumberGenerator), its time and the state In Process; its
        ''' gift certificates are spent, its payment and shipping statuses worked out, its download
        ''' keys made (GenerateDownloadKeysForOrder), and with EmailMerchantFlag the staff receipt
        ''' is mailed (MailServices.EmailMerchantReceipt). False when it was not placed; an order with
        ''' no lines never is.
        ''' </summary>
        Public Shared Function PlaceOrder(ByVal o As Orders.Order, ByVal cvv As String, ByRef message As String) As Boolean
            If o Is Nothing OrElse o.ID <= 0 OrElse o.Items.Length = 0 Then Return False
            Dim i As Integer = FindPaymentMethodIndex(o)
            If WebAppSettings.ChargeAtCheckout AndAlso i >= 0 AndAlso o.Payments(i).PaymentMethod = Interfaces.PaymentMethod.CreditCard Then
                Dim card As Orders.OrderPayment = o.Payments(i)
                Dim t As New Payment.CreditCardTerminal
                Dim b As Contacts.Address = o.BillingAddress, s As Contacts.Address = o.ShippingAddress
                t.FirstName = b.FirstName : t.MiddleInitial = b.MiddleInitial : t.LastName = b.LastName : t.CompanyName = b.CompanyName
                t.AddressLine1 = b.StreetLine1 : t.AddressLine2 = b.StreetLine2 : t.City = b.City : t.Region = b.StateName
                t.Country = ContentServices.Countries.GetISOCode(b.CountryCode) : t.PostalCode = b.PostalCode : t.PhoneNumber = b.PhoneNumber
                t.ShipFirstName = s.FirstName : t.ShipMiddleInitial = s.MiddleInitial : t.ShipLastName = s.LastName : t.ShipCompanyName = s.CompanyName
                t.ShipAddressLine1 = s.StreetLine1 : t.ShipAddressLine2 = s.StreetLine2 : t.ShipCity = s.City : t.ShipRegion = s.StateName
                t.ShipCountry = ContentServices.Countries.GetISOCode(s.CountryCode) : t.ShipPostalCode = s.PostalCode
                t.EmailAddress = o.UserName
                t.CreditCardNumber = card.CreditCardNumber
                t.CreditCardExpirationMonth = card.CreditCardExpMonth
                t.CreditCardExpirationYear = card.CreditCardExpYear
                t.CreditCardType = card.CreditCardType
                t.CreditCardHolderName = HttpUtility.HtmlDecode(card.CreditCardHolder)
                t.CreditCardVerificationCode = cvv & ""
                t.RequireVerificationCode = WebAppSettings.RequireCvv
                t.Amount = Math.Round(card.Amount, 2)
                t.MerchantOrderNumber = o.ID.ToString
                If Not t.Charge() Then
                    message = t.ResponseMessage
                    Return False
                End If
                Dim charged As New Orders.OrderPayment With {.OrderID = o.ID, .Amount = t.Amount, .AuditDate = DateTime.Now, .PaymentMethod = Interfaces.PaymentMethod.CreditCard, _
                    .PaymentType = Interfaces.PaymentRecordType.Payment, .CreditCardNumber = card.CreditCardNumber, .CreditCardType = card.CreditCardType, .CreditCardExpMonth = card.CreditCardExpMonth, _
                    .CreditCardExpYear = card.CreditCardExpYear, .CreditCardHolder = card.CreditCardHolder, .TransactionReferenceNumber = t.ResponseTransactionID, _
                    .TransactionResponseCode = t.ResponseCode, .Note = t.ResponseMessage & " AVS=" & t.AVSResponseCode}
                OrderPayments.CreateNew(charged)
            End If
            o.CompletedOrderID = CStr(Orders.OrderNumberGenerator.GenerateNewOrderNumber())
            o.TimeOfOrder = DateTime.Now
            o.StatusCode = Orders.OrderStatusCode.InProcess
            Db.Execute("UPDATE bvc_Order SET OrderNumber = @p0, OrderDate = @p1, IsPlaced = 1, Status = @p2, LastUpdated = @p1 WHERE ID = @p3", _
                o.CompletedOrderID, o.TimeOfOrder, CInt(o.StatusCode), o.ID)
            For Each p As Orders.OrderPayment In o.Payments
                If p.PaymentType = Interfaces.PaymentRecordType.Received AndAlso p.PaymentMethod = Interfaces.PaymentMethod.GiftCertificate Then
                    PaymentServices.GiftCertificates.UpdateAmountUsed(p.GiftCertificateNumber, p.Amount)
                End If
            Next
            EvaluateOrderPaymentStatus(o.ID)
            EvaluateOrderShippingStatus(o.ID)
            GenerateDownloadKeysForOrder(o)
            If WebAppSettings.EmailMerchantFlag Then MailServices.EmailMerchantReceipt(GetExistingOrder(o.ID))
            Return True
        End Function

        ''' <summary>
        ''' True when the placed order that holds the download key is paid, so that its files may
        ''' be downloaded (downloadFiles.aspx).
        ''' </summary>
        Public Shared Function IsDownloadKeyPaid(ByVal downloadKey As String) As Boolean
            Return Db.Scalar("SELECT ID FROM bvc_Order WHERE DownloadKey = @p0 AND DownloadKey <> '' AND IsPlaced = 1 AND PaymentStatus = @p1", _
                downloadKey & "", CInt(Orders.OrderPaymentStatus.Paid)) IsNot Nothing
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
