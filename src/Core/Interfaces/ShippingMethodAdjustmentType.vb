Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' How a shipping method's adjustment is added to its rate. The values are those of
    ''' Core.Shipping.ShippingMethodAdjustmentType.
    ''' </summary>
    Public Enum ShippingMethodAdjustmentType As Integer
        ''' <summary>An amount of money added to the rate.</summary>
        Dollars = 1
        ''' <summary>A percentage of the rate added to it.</summary>
        Percent = 2
    End Enum

End Namespace
