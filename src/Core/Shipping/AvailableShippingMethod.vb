Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' A shipping method offered for an order, with what it costs that order (its rate, the
    ''' method's adjustment and the store's handling fee). ServiceCode is the method's ID.
    ''' </summary>
    <Serializable()> Public Class AvailableShippingMethod
        Public Property ServiceCode As Integer
        Public Property DisplayName As String = ""
        Public Property Cost As Decimal
        Public Property ShippingType As ShippingMethodType2 = ShippingMethodType2.None
    End Class

End Namespace
