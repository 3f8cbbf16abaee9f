Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' The ways a shipping method can work out its rate from levels, and the carriers' services.
    ''' The values are those of the same types in Core.Shipping.ShippingMethodType2.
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

        ' The carriers' services, with their values in Core.Shipping.ShippingMethodType2: a
        ' package's carrier is passed where this type is taken (tracking links, type names).
        ' FedEx
        FedExDomestic = 100
        ''' <summary>
        ''' FedEx services take 100 through 119, one name per value, so every FedEx number maps back
        ''' to a single name.
        ''' </summary>
        FedExInternational = 101
        FedExEuroInt1stClass = 102
        FedExEuroIntDoorToDoor = 103
        FedExEuroIntPriority = 104
        FedExEuroIntDistPriority = 105
        FedExEuroIntDistEconomy = 106
        FedExExpress = 107
        FedExExpressSaver = 108
        FedExPriorityOvernight = 109
        FedExStandardOvernight = 110
        FedEx2Day = 111
        FedExGround = 112
        FedEx2DayAM = 113
        FedExFirstOvernight = 114
        FedexGroundHomeDelivery = 115
        FedexGroundHomeDeliveryEvening = 116
        FedexGroundHomeDeliveryEveningNationwide = 117
        FedexGroundHomeDeliveryNationwide = 118
        FedexGroundNationwide = 119

        ' UPS
        UPS1DayAir = 2200
        ''' <summary>
        ''' UPSNextDayAir shares 2200 with UPS1DayAir, and several UPS services below are likewise
        ''' spelled two ways. A test against either name matches both. Turning 2200 back into a name
        ''' (ToString, Enum.GetName) yields only one of them, and .NET does not say which, so
        ''' compare values rather than names.
        ''' </summary>
        UPSNextDayAir = 2200
        UPS1DayAirEarlyAM = 2201
        UPSNextDayAirEarlyAM = 2201
        UPS1DayAirSaver = 2202
        UPSNextDayAirSaver = 2202
        UPS2ndDayAirAM = 2203
        UPS2DayAM = 2203
        UPS2ndDayAir = 2204
        UPS3DaySelect = 2205
        UPSGround = 2206
        UPSWorldWideExpress = 2207
        UPSStandardToCanada = 2208
        ''' <summary>
        ''' UPSStandard and UPSStandardToCanada are the same value, 2208, so code cannot tell the
        ''' two apart once the value is stored.
        ''' </summary>
        UPSStandard = 2208
        UPS3DaySelectCanada = 2209
        UPSWorldWideExpressPlus = 2210
        UPSExpressEarly = 2210
        UPSWorldWideExpedited = 2211
        UPSChinaDomestic = 2212
        UPSJapanDomestic = 2213
        UPSMalaysian = 2214
        UPSPuertoRico = 2215
        UPSSingaporeDomestic = 2216
        UPSThailandDomestic = 2217
        UPSSaver = 2218
        UPSWorldWideExpressSaver = 2218
        UPSTodayExpress = 2219
        UPSTodayStandard = 2220
        ''' <summary>
        ''' Freight and ground variants run on to 2236, the highest UPS value. This keeps the UPS
        ''' block within the 2200s, clear of Canada Post at 2100 and Purolator at 2300.
        ''' </summary>
        UPSfreightLTL = 2221
        UPSfreightLTLGuaranteed = 2222
        UPSfreightLTLUrgent = 2223
        UPSGroundCA = 2224
        UPSGroundForward = 2225
        UPSGroundGF = 2226
        UPSGroundGFDropoff = 2227
        UPSGroundHazmat = 2228
        UPSGroundResidential = 2229
        UPSGroundResidentialCA = 2230
        UPSGroundResidentialDropoff = 2231
        UPSGroundResidentialGF = 2232
        UPSGroundResidentialGFDropoff = 2233
        UPSStandardDropoff = 2234
        UPSStandardGF = 2235
        UPSStandardGFDropoff = 2236

        ' US Postal Service
        USPSLetter = 300
        ''' <summary>
        ''' Most postal services have a plain name and a USPS-prefixed one on a shared value. The
        ''' block covers 300 through 318.
        ''' </summary>
        USPSFirstClassLetter = 300
        FirstClassMail = 301
        USPSFirstClass = 301
        FirstClassMailParcel = 302
        USPSFirstClassParcel = 302
        PriorityMail = 303
        USPSPriorityMail = 303
        ''' <summary>
        ''' These three flat-rate values, 304 to 306, are distinct from USPSPriorityMailFlatRateBox
        ''' (316) and USPSPriorityMailFlatRateEnvelope (317), so a check for one of them does not
        ''' match the others.
        ''' </summary>
        PriorityMailCommercialFlatRate = 304
        PriorityMailSmallFlatRate = 305
        PriorityMailLargeFlatRate = 306
        MediaMail = 307
        USPSMediaMail = 307
        ExpressMail = 308
        USPSExpressMail = 308
        ExpressMailFlatRate = 309
        USPSExpressMailFlatRate = 309
        ExpressMailSameDayAndFuture = 310
        USPSBoundPrintedMatter = 311
        USPSGlobalExpressMail = 312
        USPSGlobalPriorityMail = 313
        USPSLibraryMail = 314
        USPSParcelPost = 315
        USPSPriorityMailFlatRateBox = 316
        USPSPriorityMailFlatRateEnvelope = 317
        USPSCustomMailFlats = 318

        ' Canada Post
        CanadaPostRegularDomestic = 2100
        ''' <summary>
        ''' Canada Post takes 2100 through 2114 with one name per value: domestic services first,
        ''' then US-bound, then international.
        ''' </summary>
        CanadaPostExpeditedDomestic = 2101
        CanadaPostExpressDomestic = 2102
        CanadaPostPriorityDomestic = 2103
        CanadaPostPADomestic = 2104
        CanadaPostSPDomestic = 2105
        CanadaPostSurfaceUS = 2106
        CanadaPostAirUS = 2107
        CanadaPostExpeditedUS = 2108
        CanadaPostExpressUS = 2109
        CanadaPostSurfaceInternational = 2110
        CanadaPostAirInternational = 2111
        CanadaPostRegularInternational = 2112
        CanadaPostExpeditedInternational = 2113
        CanadaPostExpressInternational = 2114

        ' DHL
        DHLGroundDomestic = 500
        ''' <summary>
        ''' DHL services take 500 through 505, one name per value, a block that no other carrier's
        ''' range overlaps.
        ''' </summary>
        DHLExpressDomestic = 501
        DHLGroundExpressUS = 502
        DHLExpressUS = 503
        DHLGroundInternational = 504
        DHLExpressInternational = 505

        ' Purolator
        PurolatorGround = 2300
        ''' <summary>
        ''' Purolator takes 2300 through 2306, the largest values in the type. A new carrier's
        ''' services need a block that none of these ranges uses.
        ''' </summary>
        PurolatorExpress = 2301
        PurolatorExpress9AM = 2302
        PurolatorExpress1030AM = 2303
        PurolatorExpressEnvelope = 2304
        PurolatorExpressPack = 2305
        PurolatorExpressBox = 2306
    End Enum

End Namespace
