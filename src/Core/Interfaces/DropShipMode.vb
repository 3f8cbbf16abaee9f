Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' Who ships an order line, in the values of Catalog.ProductDropShipMode (an order line's
    ''' DropShipMode). SiteAssistedDropShip, which the gift certificate page gives its line, is the
    ''' store itself (ProductDropShipMode.Store).
    ''' </summary>
    Public Enum DropShipMode
        SiteAssistedDropShip = 0
    End Enum

End Namespace
