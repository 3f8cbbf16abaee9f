Namespace TorriTra.IXNOTRO.Core.Shipping

    ''' <summary>
    ''' How a shipping method works out its rate, or which carrier service it is. The code spells
    ''' some methods more than one way; each spelling of one method has the same value. The rate
    ''' types share their values with Interfaces.ShippingMethodType.
    ''' </summary>
    Public Enum ShippingMethodType2 As Integer
        None = 0
        ''' <summary>One fixed amount per order: the method's adjustment.</summary>
        FixedPrice = 1
        PredeterminedAmount = 1
        FlatRate = 1
        FlatRatePerOrder = 1
        ''' <summary>A rate by the order's subtotal, from the method's levels.</summary>
        OrderTotal = 2
        ByOrderTotal = 2
        ''' <summary>A rate by the order's total weight, from the method's levels.</summary>
        Weight = 3
        ByWeight = 3
        ''' <summary>A rate by the number of items ordered, from the method's levels.</summary>
        ItemCount = 4
        FlatRatePerItem = 6
        FreeShipping = 7
        InStorePickup = 8
        Custom = 9
        Other = 10

        ' FedEx
        FedExDomestic = 100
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
        UPS1DayAir = 200
        UPSNextDayAir = 200
        UPS1DayAirEarlyAM = 201
        UPSNextDayAirEarlyAM = 201
        UPS1DayAirSaver = 202
        UPSNextDayAirSaver = 202
        UPS2ndDayAirAM = 203
        UPS2DayAM = 203
        UPS2ndDayAir = 204
        UPS3DaySelect = 205
        UPSGround = 206
        UPSWorldWideExpress = 207
        UPSStandardToCanada = 208
        UPSStandard = 208
        UPS3DaySelectCanada = 209
        UPSWorldWideExpressPlus = 210
        UPSExpressEarly = 210
        UPSWorldWideExpedited = 211
        UPSChinaDomestic = 212
        UPSJapanDomestic = 213
        UPSMalaysian = 214
        UPSPuertoRico = 215
        UPSSingaporeDomestic = 216
        UPSThailandDomestic = 217
        UPSSaver = 218
        UPSWorldWideExpressSaver = 218
        UPSTodayExpress = 219
        UPSTodayStandard = 220
        UPSfreightLTL = 221
        UPSfreightLTLGuaranteed = 222
        UPSfreightLTLUrgent = 223
        UPSGroundCA = 224
        UPSGroundForward = 225
        UPSGroundGF = 226
        UPSGroundGFDropoff = 227
        UPSGroundHazmat = 228
        UPSGroundResidential = 229
        UPSGroundResidentialCA = 230
        UPSGroundResidentialDropoff = 231
        UPSGroundResidentialGF = 232
        UPSGroundResidentialGFDropoff = 233
        UPSStandardDropoff = 234
        UPSStandardGF = 235
        UPSStandardGFDropoff = 236

        ' US Postal Service
        USPSLetter = 300
        USPSFirstClassLetter = 300
        FirstClassMail = 301
        USPSFirstClass = 301
        FirstClassMailParcel = 302
        USPSFirstClassParcel = 302
        PriorityMail = 303
        USPSPriorityMail = 303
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
        CanadaPostRegularDomestic = 400
        CanadaPostExpeditedDomestic = 401
        CanadaPostExpressDomestic = 402
        CanadaPostPriorityDomestic = 403
        CanadaPostPADomestic = 404
        CanadaPostSPDomestic = 405
        CanadaPostSurfaceUS = 406
        CanadaPostAirUS = 407
        CanadaPostExpeditedUS = 408
        CanadaPostExpressUS = 409
        CanadaPostSurfaceInternational = 410
        CanadaPostAirInternational = 411
        CanadaPostRegularInternational = 412
        CanadaPostExpeditedInternational = 413
        CanadaPostExpressInternational = 414

        ' DHL
        DHLGroundDomestic = 500
        DHLExpressDomestic = 501
        DHLGroundExpressUS = 502
        DHLExpressUS = 503
        DHLGroundInternational = 504
        DHLExpressInternational = 505

        ' Purolator
        PurolatorGround = 600
        PurolatorExpress = 601
        PurolatorExpress9AM = 602
        PurolatorExpress1030AM = 603
        PurolatorExpressEnvelope = 604
        PurolatorExpressPack = 605
        PurolatorExpressBox = 606
    End Enum

    ''' <summary>
    ''' How the store's handling fee (WebAppSettings.HandlingFee) is charged on an order.
    ''' </summary>
    Public Enum HandlingFeeType As Integer
        ''' <summary>The fee once per order.</summary>
        FixedAmount = 1
        ''' <summary>The fee as a percentage of the order's subtotal.</summary>
        OrderPercentage = 2
        ''' <summary>The fee for each item ordered.</summary>
        PerItem = 3
    End Enum

    ''' <summary>
    ''' The carrier whose live rates the store shows (WebAppSettings.ShippingRealTimeProvider).
    ''' </summary>
    Public Enum RealTimeProvider As Integer
        None = 0
        UPS = 1
    End Enum

    ''' <summary>
    ''' How a shipping method's adjustment is added to its rate: an amount of money, or a
    ''' percentage of the rate. Same values as Interfaces.ShippingMethodAdjustmentType.
    ''' </summary>
    Public Enum ShippingMethodAdjustmentType As Integer
        Fixed = 1
        Percent = 2
    End Enum

End Namespace
