' Part of the stand-in for UPS's online tools (BVSoftware.UPS.OnlineTools); see Registration.vb.

Namespace BVSoftware.UPS.OnlineTools

    ''' <summary>
    ''' The package types UPS rates by, with UPS's own packaging codes as values (the store keeps the
    ''' number in the UpsRatesPackageType setting).
    ''' </summary>
    Public Enum PackagingType
        Unknown = 0
        UPSLetter = 1
        CustomerSupplied = 2
        Tube = 3
        Pak = 4
        ExpressBox = 21
        Box25Kg = 24
        Box10Kg = 25
        Pallet = 30
    End Enum

End Namespace
