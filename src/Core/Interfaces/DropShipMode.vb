Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' Who ships an order line, in the values of Catalog.ProductDropShipMode (an order line's
    ''' DropShipMode). SiteAssistedDropShip, which the gift certificate page gives its line, is the
    ''' store itself (ProductDropShipMode.Store), as is StoreShipsToCustomer, which the admin's
    ''' order editor gives the lines it adds.
    ''' </summary>
    Public Enum DropShipMode
        SiteAssistedDropShip = 0
        StoreShipsToCustomer = 0
    End Enum

End Namespace
