Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' The state of an order (bvc_Order.Status). An order not yet placed is a cart (Shopping).
    ''' The pages spell some states several ways; each spelling has the state's value.
    ''' </summary>
    Public Enum OrderStatusCode
        Shopping = 0
        ShoppingCart = 0
        OrderShoppingCart = 0
        Cart = 0
        Quote = 0
        InProcess = 1
        OrderInProcess = 1
        OnHold = 2
        OrderOnHold = 2
        Problem = 3
        OrderProblem = 3
        Completed = 4
        Complete = 4
        OrderComplete = 4
        Cancelled = 5
        OrderCancelled = 5
        Voided = 6
        Void = 6
        OrderVoided = 6
    End Enum

    ''' <summary>
    ''' How far an order is paid (bvc_Order.PaymentStatus), under each spelling the pages use. The
    ''' values stay apart from OrderStatusCode's: the order manager's bulk list switches on both.
    ''' </summary>
    Public Enum OrderPaymentStatus
        Incomplete = 0
        Unpaid = 0
        PaymentNone = 0
        AuthorizedPendingReview = 10
        Authorized = 10
        PaymentAuthorized = 10
        PendingAuthorize = 10
        Complete = 20
        Paid = 20
        FullyPaid = 20
        PaymentComplete = 20
        Problem = 30
        PaymentError = 30
        Other = 30
    End Enum

    ''' <summary>
    ''' How far an order is shipped (bvc_Order.ShippingStatus), under each spelling the pages use.
    ''' </summary>
    Public Enum OrderShippingStatus
        Unknown = 0
        NothingToShip = 0
        Unshipped = 1
        NotShipped = 1
        PartiallyShipped = 2
        Partially = 2
        Shipped = 3
    End Enum

End Namespace
