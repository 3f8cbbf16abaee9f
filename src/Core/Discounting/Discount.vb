Namespace TorriTra.IXNOTRO.Core.Discounting

    ''' <summary>
    ''' What a discount takes its amount off: the order's subtotal, the price of the products named
    ''' in it (Product and SelectProducts are the same), or the cost of shipping.
    ''' </summary>
    Public Enum DiscountType
        Order = 1
        Product = 2
        SelectProducts = 2
        Shipping = 3
    End Enum

    ''' <summary>
    ''' How a discount's Amount is taken off: as a sum of money, or as a percentage (10 for 10 %).
    ''' </summary>
    Public Enum DiscountAmountType
        Amount = 1
        Percent = 2
    End Enum

    ''' <summary>
    ''' A discount (bvc_Discount). From StartDate to EndDate it takes Amount (AmountType) off what
    ''' ApplyTo names, for orders of at least QualifyQty items and QualifyTotal in value. One that
    ''' RequiresCoupon applies only to orders holding its CouponCode, which a customer may use in
    ''' MaxUsesPerCustomer orders; an ExclusiveOffer code is not combined with other codes. A shipping
    ''' discount with a ShipMethodID applies to that shipping method only (0: to all).
    ''' </summary>
    Public Class Discount
        Public Property ID As Integer
        Public Property ApplyTo As DiscountType = DiscountType.Order
        Public Property AmountType As DiscountAmountType = DiscountAmountType.Amount
        Public Property Amount As Decimal
        Public Property StartDate As DateTime = DateTime.Now
        Public Property EndDate As DateTime = DateTime.Now
        Public Property QualifyQty As Integer
        Public Property QualifyTotal As Decimal
        Public Property RequiresCoupon As Boolean
        Public Property CouponCode As String = ""
        Public Property MaxUsesPerCustomer As Integer
        Public Property ExclusiveOffer As Boolean
        Public Property ShipMethodID As Integer

        ''' <summary>
        ''' What this discount takes off the value: Amount, or Amount percent of it; never more than
        ''' the value itself.
        ''' </summary>
        Friend Function AmountOff(ByVal value As Decimal) As Decimal
            Dim off As Decimal
            If AmountType = DiscountAmountType.Percent Then
                off = Math.Round(value * Amount / 100D, 2)
            Else
                off = Amount
            End If
            If off > value Then off = value
            If off < 0 Then off = 0
            Return off
        End Function

    End Class

End Namespace
