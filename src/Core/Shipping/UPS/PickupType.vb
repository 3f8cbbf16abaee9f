Namespace TorriTra.IXNOTRO.Core.Shipping.UPS.OnlineTools

    ''' <summary>
    ''' How UPS collects the store's parcels, which changes the rates UPS quotes. The values are
    ''' UPS's own pickup codes; the store keeps the number in the UpsRatesPickupType setting.
    ''' </summary>
    Public Enum PickupType As Integer
        DailyPickup = 1
        CustomerCounter = 3
        OneTimePickup = 6
        OnCallAir = 7
        SuggestedRetailRates = 11
        LetterCenter = 19
        AirServiceCenter = 20
    End Enum

End Namespace
