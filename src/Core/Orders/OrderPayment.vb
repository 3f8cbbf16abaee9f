Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' A payment record of an order (bvc_OrderPayment): what the customer pays with (PaymentMethod)
    ''' and what kind of record it is (PaymentType), with the method's details.
    ''' </summary>
    <Serializable()> Public Class OrderPayment
        Public Property ID As Integer
        Public Property OrderID As Integer
        Public Property Amount As Decimal
        Public Property AuditDate As DateTime = DateTime.Now
        Public Property PaymentMethod As Interfaces.PaymentMethod = Interfaces.PaymentMethod.Other
        Public Property PaymentType As Interfaces.PaymentRecordType = Interfaces.PaymentRecordType.Received
        Public Property CreditCardNumber As String = ""
        Public Property CreditCardType As Interfaces.CreditCardType
        Public Property CreditCardExpMonth As Integer
        Public Property CreditCardExpYear As Integer
        Public Property CreditCardHolder As String = ""
        Public Property GiftCertificateNumber As String = ""
        Public Property PurchaseOrderNumber As String = ""
        Public Property CheckNumber As String = ""
        Public Property AuthorizationOnly As Boolean
        Public Property TransactionReferenceNumber As String = ""
        Public Property TransactionResponseCode As String = ""
        Public Property Note As String = ""
    End Class

End Namespace
