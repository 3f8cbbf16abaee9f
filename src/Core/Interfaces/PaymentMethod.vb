Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' How a payment of an order is made. The code spells some methods several ways; each spelling
    ''' is here with the method's one value (the PaymentMethod column of bvc_OrderPayment).
    ''' </summary>
    Public Enum PaymentMethod
        Other = 0
        OtherPayment = 0
        CreditCard = 1
        GiftCertificate = 2
        PayPal = 3
        PurchaseOrder = 4
        Telephone = 5
        TelephoneCall = 5
        Email = 6
        EmailOrder = 6
        AuthorizeByEmail = 6
        Fax = 7
        FaxOrder = 7
        AuthorizeByFax = 7
        Check = 8
        CheckMoneyOrder = 8
        Cash = 9
        CustomerAccount = 10
        Data = 11
        ElectronicCheck = 12
    End Enum

    ''' <summary>
    ''' What a payment record of an order is: a payment (the method the customer chose at checkout
    ''' and money received are one kind, spelled several ways), an information record (such as a
    ''' card authorization), or a refund.
    ''' </summary>
    Public Enum PaymentRecordType
        Received = 1
        Payment = 1
        PaymentOrCharge = 1
        Actual = 1
        Info = 2
        Refund = 3
    End Enum

End Namespace
