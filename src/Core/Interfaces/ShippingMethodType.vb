Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' The ways a shipping method can work out its rate from levels. The values are those of the
    ''' same types in Core.Shipping.ShippingMethodType2.
    ''' </summary>
    Public Enum ShippingMethodType As Integer
        ''' <summary>Levels by the order's subtotal.</summary>
        ByOrderTotal = 2
        ''' <summary>Levels by the order's total weight.</summary>
        ByTotalWeight = 3
        ''' <summary>Levels by the number of items ordered.</summary>
        ByItemCount = 4
        ''' <summary>Levels by the number of items ordered; the level's amount is charged per item.</summary>
        ByItemCountMultiply = 5
    End Enum

End Namespace
