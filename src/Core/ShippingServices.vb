Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The store's shipping methods (bvc_ShippingMethod) and what they cost an order. The carriers'
    ''' live rates (UPS, US Postal, FedEx) are in ShippingServices.RealTime.vb.
    ''' </summary>
    Partial Public Class ShippingServices

        ''' <summary>
        ''' Every shipping method by name: columns ID, Name, Type, Adjustment, AdjustmentType. The
        ''' table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAllShippingMethods() As DataTable
            ' The Name sort puts the methods in alphabetical order for display; ID breaks ties, so
            ' two methods with the same name always come back in the same order.
            Return Db.InDataSet(Db.GetTable("SELECT ID, Name, Type, Adjustment, AdjustmentType FROM bvc_ShippingMethod ORDER BY Name, ID"))
        End Function

        ''' <summary>
        ''' The shipping methods that serve the country with the code, as GetAllShippingMethods().
        ''' </summary>
        Public Shared Function GetAllShippingMethods(ByVal countryCode As String) As DataTable
            ' A method is left out only when a restriction row names it together with this country
            ' code; a method with no restriction rows is listed for every country. Appending ""
            ' turns a Nothing code into a string, so the parameter is never null.
            Return Db.InDataSet(Db.GetTable("SELECT m.ID, m.Name, m.Type, m.Adjustment, m.AdjustmentType FROM bvc_ShippingMethod m " & _
                "WHERE NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodCountryRestriction x WHERE x.ShippingMethodID = m.ID AND x.CountryCode = @p0) ORDER BY m.Name, m.ID", countryCode & ""))
        End Function

        ''' <summary>
        ''' The shipping methods that serve the country with the code and the region with the id,
        ''' as GetAllShippingMethods().
        ''' </summary>
        Public Shared Function GetAllShippingMethods(ByVal countryCode As String, ByVal regionID As Integer) As DataTable
            ' The country and region checks are separate NOT EXISTS tests joined by AND, so a
            ' restriction row on either one hides the method. A region restriction hides it even
            ' when the country itself is allowed.
            Return Db.InDataSet(Db.GetTable("SELECT m.ID, m.Name, m.Type, m.Adjustment, m.AdjustmentType FROM bvc_ShippingMethod m " & _
                "WHERE NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodCountryRestriction x WHERE x.ShippingMethodID = m.ID AND x.CountryCode = @p0) " & _
                "AND NOT EXISTS (SELECT 1 FROM bvc_ShippingMethodRegionRestriction y WHERE y.ShippingMethodID = m.ID AND y.RegionID = @p1) ORDER BY m.Name, m.ID", countryCode & "", regionID))
        End Function

        ''' <summary>
        ''' The methods that serve the country and region of the order's shipping address, each with
        ''' what it costs the order: its rate, plus its adjustment, plus the store's handling fee.
        ''' A carrier's method comes only when the carrier gives a rate.
        ''' </summary>
        Public Shared Function GetAvailableShippingMethodsForOrder(ByVal order As Orders.Order) As Shipping.AvailableShippingMethod()
            Dim result As New System.Collections.Generic.List(Of Shipping.AvailableShippingMethod)
            ' Without a shipping address, the filter runs with these defaults rather than failing.
            ' The methods listed are then those not restricted for these values.
            Dim countryCode As String = ""
            Dim regionID As Integer = 0
            If order.ShippingAddress IsNot Nothing Then
                countryCode = order.ShippingAddress.CountryCode & ""
                regionID = order.ShippingAddress.StateCode
            End If
            ' The handling fee depends only on the order, so it is computed once here and added to
            ' every method's cost below. That makes it the same amount for every method in the
            ' list.
            Dim handling As Decimal = CalculateHandlingFee(order)
            ' The rows come back in Name, ID order, so the returned array keeps that order for the
            ' methods that pass.
            For Each r As DataRow In GetAllShippingMethods(countryCode, regionID).Rows
                Dim method As New Shipping.ShipMethod
                ' Each row is reloaded as a full ShipMethod, since the rate and adjustment code
                ' needs the whole object and not just the row's columns. A row whose Load returns
                ' False is skipped without error.
                If method.Load(CInt(r("ID"))) Then
                    ' A negative rate means the method has nothing for this order, for instance a
                    ' carrier that gave no rate. Such a method is dropped from the list rather
                    ' than shown at a wrong price.
                    Dim rate As Decimal = CalculateRate(method, order)
                    If rate >= 0 Then
                        ' The adjustment is applied to the rate before handling is added. A
                        ' percent adjustment of 15 on a rate of 10.00 gives 11.50. A fixed
                        ' adjustment of 2.50 on the same rate gives 12.50.
                        If method.AdjustmentType = Shipping.ShippingMethodAdjustmentType.Percent Then
                            rate += rate * method.Adjustment / 100D
                        Else
                            rate += method.Adjustment
                        End If
                        Dim available As New Shipping.AvailableShippingMethod
                        available.ServiceCode = method.ID
                        available.DisplayName = method.Name
                        available.ShippingType = method.Type
                        ' Rounding happens once, on the sum, and Math.Round with no mode rounds a
                        ' midpoint to the even digit. For example, 11.50 + 1.25 gives a Cost of
                        ' 12.75. ApplyAvailableShippingMethodToOrder later splits this Cost back
                        ' into handling and shipping.
                        available.Cost = Math.Round(rate + handling, 2)
                        result.Add(available)
                    End If
                End If
            Next
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Makes the method the order's shipping method and stores it: its cost becomes the order's
        ''' handling fee (the store's fee for the order; none for a method that is not one of the
        ''' store's, such as the "To Be Determined" placeholder) and shipping total (the rest).
        ''' </summary>
        Public Shared Function ApplyAvailableShippingMethodToOrder(ByVal order As Orders.Order, ByVal method As Shipping.AvailableShippingMethod) As Boolean
            ' Neither argument is optional, and nothing is changed or stored when either one is
            ' missing.
            If order Is Nothing OrElse method Is Nothing Then Return False
            Dim handling As Decimal = 0
            ' The fee is recomputed from the order as it is now and rounded as in
            ' GetAvailableShippingMethodsForOrder. It is capped at the method's cost, so the fee
            ' can take at most the whole cost. For a cost of 12.75 and a fee of 1.25, HandlingFee
            ' is 1.25 and ShippingTotal is 11.50. For a cost of 0.50, HandlingFee is 0.50 and
            ' ShippingTotal is 0. A ServiceCode of 0 or below puts the whole cost in
            ' ShippingTotal.
            If method.ServiceCode > 0 Then handling = Math.Min(Math.Round(CalculateHandlingFee(order), 2), method.Cost)
            ' The order object is changed before the database write. These values stay on the
            ' object even when the UPDATE below reports no row.
            order.ShippingMethodID = method.ServiceCode
            order.ShippingMethodName = method.DisplayName & ""
            order.HandlingFee = handling
            ' HandlingFee and ShippingTotal always add back up to method.Cost, whatever the fee
            ' turns out to be.
            order.ShippingTotal = method.Cost - handling
            ' The result is True only when the UPDATE changed at least one bvc_Order row with the
            ' order's ID. LastUpdated is set from the server's local clock.
            Return Db.Execute("UPDATE bvc_Order SET ShippingMethodID = @p0, ShippingMethodName = @p1, ShippingTotal = @p2, HandlingFee = @p3, LastUpdated = @p4 WHERE ID = @p5", _
                order.ShippingMethodID, order.ShippingMethodName, order.ShippingTotal, order.HandlingFee, DateTime.Now, order.ID) > 0
        End Function

        ''' <summary>
        ''' The store's handling fee for the order (WebAppSettings.HandlingFee and HandlingFeeType):
        ''' the fee once, the fee for each item, or the fee as a percentage of the subtotal.
        ''' </summary>
        Friend Shared Function CalculateHandlingFee(ByVal order As Orders.Order) As Decimal
            ' The result is not rounded here; both callers round it to cents themselves.
            Select Case WebAppSettings.HandlingFeeType
                ' With a fee of 0.50 and 4 items, the result is 2.00.
                Case Shipping.HandlingFeeType.PerItem
                    Return WebAppSettings.HandlingFee * order.ItemCount
                ' The setting is read as a percent, not a fraction. A fee of 5 on a subtotal of
                ' 80.00 gives 4.00.
                Case Shipping.HandlingFeeType.OrderPercentage
                    Return order.SubTotal * WebAppSettings.HandlingFee / 100D
                ' Any other fee type, including one not listed here, charges the setting once per
                ' order.
                Case Else
                    Return WebAppSettings.HandlingFee
            End Select
        End Function

        ''' <summary>
        ''' The method's rate for the order before its adjustment; negative when it has none. Rates
        ''' by levels charge the level with the highest threshold that the order's weight, subtotal
        ''' or item count is greater than (0 when there is none); by item count multiplied, that
        ''' charge for each item. A fixed price is its adjustment alone. Carrier methods get the
        ''' carrier's rate.
        ''' </summary>
        Private Shared Function CalculateRate(ByVal method As Shipping.ShipMethod, ByVal order As Orders.Order) As Decimal
            ' The type is compared as an integer because the cases are members of
            ' Interfaces.ShippingMethodType, while method.Type is a Shipping.ShippingMethodType2.
            Select Case CInt(method.Type)
                Case Interfaces.ShippingMethodType.ByTotalWeight
                    Return LevelCharge(method, order.TotalWeight)
                Case Interfaces.ShippingMethodType.ByOrderTotal
                    Return LevelCharge(method, order.SubTotal)
                Case Interfaces.ShippingMethodType.ByItemCount
                    Return LevelCharge(method, order.ItemCount)
                ' The level is chosen by the item count, and its charge is then multiplied by that
                ' count. A level charge of 2.00 with 3 items gives 6.00.
                Case Interfaces.ShippingMethodType.ByItemCountMultiply
                    Return LevelCharge(method, order.ItemCount) * order.ItemCount
                ' Any type that is neither a level type nor a carrier type returns 0D. This covers
                ' fixed price and the Canada Post, DHL and Purolator types, since IsCarrierType
                ' does not list them. For those, the cost is then the adjustment alone.
                Case Else
                    ' Only here can the result be negative, which is how a carrier signals that it
                    ' has no rate for the order.
                    If IsCarrierType(method.Type) Then
                        Return GetRealTimeRate(method, order)
                    End If
                    Return 0D
            End Select
        End Function

        ''' <summary>
        ''' The charge of the method's level with the highest threshold below the value; 0 when the
        ''' value is above none.
        ''' </summary>
        Private Shared Function LevelCharge(ByVal method As Shipping.ShipMethod, ByVal value As Decimal) As Decimal
            ' The strict "<" means a value equal to a threshold falls to the level below. With
            ' levels at 0 (5.00) and 10 (8.00), a value of 10 costs 5.00 and 10.5 costs 8.00. A
            ' value of 0 matches no level. When two levels share a threshold, the one with the
            ' higher ID wins.
            Dim charge As Object = Db.Scalar("SELECT Charge FROM bvc_ShippingMethodLevel WHERE ShippingMethodID = @p0 AND Total < @p1 ORDER BY Total DESC, ID DESC LIMIT 1", method.ID, value)
            ' When no level lies below the value, the charge is 0, so the method stays in the list
            ' at no rate cost rather than being dropped.
            If charge Is Nothing Then Return 0D
            Return CDec(charge)
        End Function

        ''' <summary>
        ''' True for the FedEx, UPS and US Postal methods, whose rates come from the carrier.
        ''' </summary>
        Private Shared Function IsCarrierType(ByVal type As Shipping.ShippingMethodType2) As Boolean
            Select Case type
                ' Each range covers every enum member whose number lies between the two ends.
                ' Adding a carrier member outside these numbers leaves it out of real-time rating.
                Case Shipping.ShippingMethodType2.FedExDomestic To Shipping.ShippingMethodType2.FedexGroundNationwide, _
                     Shipping.ShippingMethodType2.UPS1DayAir To Shipping.ShippingMethodType2.UPSStandardGFDropoff, _
                     Shipping.ShippingMethodType2.USPSLetter To Shipping.ShippingMethodType2.USPSCustomMailFlats
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' The name of a shipping method type, as the admin lists it.
        ''' </summary>
        Public Shared Function GetShippingMethodTypeName(ByVal type As Shipping.ShippingMethodType2) As String
            ' Select Case takes the first Case whose value matches, so each number gets the name
            ' of the first case that equals it.
            Select Case type
                Case Shipping.ShippingMethodType2.None
                    Return "None"
                Case Shipping.ShippingMethodType2.FixedPrice
                    Return "Fixed Price Per Order"
                Case Shipping.ShippingMethodType2.OrderTotal
                    Return "By Order Total"
                Case Shipping.ShippingMethodType2.Weight
                    Return "By Total Weight"
                Case Shipping.ShippingMethodType2.ItemCount
                    Return "By Item Count"
                Case Shipping.ShippingMethodType2.FlatRatePerItem
                    Return "Flat Rate Per Item"
                Case Shipping.ShippingMethodType2.FreeShipping
                    Return "Free Shipping"
                Case Shipping.ShippingMethodType2.InStorePickup
                    Return "In Store Pickup"
                Case Shipping.ShippingMethodType2.Custom
                    Return "Custom"
                Case Shipping.ShippingMethodType2.Other
                    Return "Other"
                Case Shipping.ShippingMethodType2.FedExDomestic
                    Return "FedEx Domestic"
                Case Shipping.ShippingMethodType2.FedExInternational
                    Return "FedEx International"
                Case Shipping.ShippingMethodType2.FedExEuroInt1stClass
                    Return "FedEx Europe International First"
                Case Shipping.ShippingMethodType2.FedExEuroIntDoorToDoor
                    Return "FedEx Europe International Door to Door"
                Case Shipping.ShippingMethodType2.FedExEuroIntPriority
                    Return "FedEx Europe International Priority"
                Case Shipping.ShippingMethodType2.FedExEuroIntDistPriority
                    Return "FedEx Europe International Distribution Priority"
                Case Shipping.ShippingMethodType2.FedExEuroIntDistEconomy
                    Return "FedEx Europe International Distribution Economy"
                Case Shipping.ShippingMethodType2.FedExExpress
                    Return "FedEx Express"
                Case Shipping.ShippingMethodType2.FedExExpressSaver
                    Return "FedEx Express Saver"
                Case Shipping.ShippingMethodType2.FedExPriorityOvernight
                    Return "FedEx Priority Overnight"
                Case Shipping.ShippingMethodType2.FedExStandardOvernight
                    Return "FedEx Standard Overnight"
                Case Shipping.ShippingMethodType2.FedEx2Day
                    Return "FedEx 2Day"
                Case Shipping.ShippingMethodType2.FedExGround
                    Return "FedEx Ground"
                Case Shipping.ShippingMethodType2.FedEx2DayAM
                    Return "FedEx 2Day A.M."
                Case Shipping.ShippingMethodType2.FedExFirstOvernight
                    Return "FedEx First Overnight"
                Case Shipping.ShippingMethodType2.FedexGroundHomeDelivery
                    Return "FedEx Home Delivery"
                Case Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEvening
                    Return "FedEx Home Delivery Evening"
                Case Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEveningNationwide
                    Return "FedEx Home Delivery Evening Nationwide"
                Case Shipping.ShippingMethodType2.FedexGroundHomeDeliveryNationwide
                    Return "FedEx Home Delivery Nationwide"
                Case Shipping.ShippingMethodType2.FedexGroundNationwide
                    Return "FedEx Ground Nationwide"
                Case Shipping.ShippingMethodType2.UPS1DayAir
                    Return "UPS Next Day Air"
                Case Shipping.ShippingMethodType2.UPS1DayAirEarlyAM
                    Return "UPS Next Day Air Early A.M."
                Case Shipping.ShippingMethodType2.UPS1DayAirSaver
                    Return "UPS Next Day Air Saver"
                Case Shipping.ShippingMethodType2.UPS2ndDayAirAM
                    Return "UPS 2nd Day Air A.M."
                Case Shipping.ShippingMethodType2.UPS2ndDayAir
                    Return "UPS 2nd Day Air"
                Case Shipping.ShippingMethodType2.UPS3DaySelect
                    Return "UPS 3 Day Select"
                Case Shipping.ShippingMethodType2.UPSGround
                    Return "UPS Ground"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpress
                    Return "UPS Worldwide Express"
                Case Shipping.ShippingMethodType2.UPSStandardToCanada
                    Return "UPS Standard to Canada"
                Case Shipping.ShippingMethodType2.UPS3DaySelectCanada
                    Return "UPS 3 Day Select (from Canada)"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpressPlus
                    Return "UPS Worldwide Express Plus"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpedited
                    Return "UPS Worldwide Expedited"
                Case Shipping.ShippingMethodType2.UPSChinaDomestic
                    Return "UPS China Domestic"
                Case Shipping.ShippingMethodType2.UPSJapanDomestic
                    Return "UPS Japan Domestic"
                Case Shipping.ShippingMethodType2.UPSMalaysian
                    Return "UPS Malaysia Domestic"
                Case Shipping.ShippingMethodType2.UPSPuertoRico
                    Return "UPS Puerto Rico"
                Case Shipping.ShippingMethodType2.UPSSingaporeDomestic
                    Return "UPS Singapore Domestic"
                Case Shipping.ShippingMethodType2.UPSThailandDomestic
                    Return "UPS Thailand Domestic"
                Case Shipping.ShippingMethodType2.UPSSaver
                    Return "UPS Saver"
                Case Shipping.ShippingMethodType2.UPSTodayExpress
                    Return "UPS Today Express"
                Case Shipping.ShippingMethodType2.UPSTodayStandard
                    Return "UPS Today Standard"
                Case Shipping.ShippingMethodType2.UPSfreightLTL
                    Return "UPS Freight LTL"
                Case Shipping.ShippingMethodType2.UPSfreightLTLGuaranteed
                    Return "UPS Freight LTL Guaranteed"
                Case Shipping.ShippingMethodType2.UPSfreightLTLUrgent
                    Return "UPS Freight LTL Urgent"
                Case Shipping.ShippingMethodType2.UPSGroundCA
                    Return "UPS Ground (Canada)"
                Case Shipping.ShippingMethodType2.UPSGroundForward
                    Return "UPS Ground Forward"
                Case Shipping.ShippingMethodType2.UPSGroundGF
                    Return "UPS Ground GF"
                Case Shipping.ShippingMethodType2.UPSGroundGFDropoff
                    Return "UPS Ground GF Drop-off"
                Case Shipping.ShippingMethodType2.UPSGroundHazmat
                    Return "UPS Ground Hazmat"
                Case Shipping.ShippingMethodType2.UPSGroundResidential
                    Return "UPS Ground Residential"
                Case Shipping.ShippingMethodType2.UPSGroundResidentialCA
                    Return "UPS Ground Residential (Canada)"
                Case Shipping.ShippingMethodType2.UPSGroundResidentialDropoff
                    Return "UPS Ground Residential Drop-off"
                Case Shipping.ShippingMethodType2.UPSGroundResidentialGF
                    Return "UPS Ground Residential GF"
                Case Shipping.ShippingMethodType2.UPSGroundResidentialGFDropoff
                    Return "UPS Ground Residential GF Drop-off"
                Case Shipping.ShippingMethodType2.UPSStandardDropoff
                    Return "UPS Standard Drop-off"
                Case Shipping.ShippingMethodType2.UPSStandardGF
                    Return "UPS Standard GF"
                Case Shipping.ShippingMethodType2.UPSStandardGFDropoff
                    Return "UPS Standard GF Drop-off"
                Case Shipping.ShippingMethodType2.USPSLetter
                    Return "US Postal First-Class Letter"
                Case Shipping.ShippingMethodType2.FirstClassMail
                    Return "US Postal First-Class Mail"
                Case Shipping.ShippingMethodType2.FirstClassMailParcel
                    Return "US Postal First-Class Mail Parcel"
                Case Shipping.ShippingMethodType2.PriorityMail
                    Return "US Postal Priority Mail"
                Case Shipping.ShippingMethodType2.PriorityMailCommercialFlatRate
                    Return "US Postal Priority Mail Commercial Flat Rate"
                Case Shipping.ShippingMethodType2.PriorityMailSmallFlatRate
                    Return "US Postal Priority Mail Small Flat Rate Box"
                Case Shipping.ShippingMethodType2.PriorityMailLargeFlatRate
                    Return "US Postal Priority Mail Large Flat Rate Box"
                Case Shipping.ShippingMethodType2.MediaMail
                    Return "US Postal Media Mail"
                Case Shipping.ShippingMethodType2.ExpressMail
                    Return "US Postal Express Mail"
                Case Shipping.ShippingMethodType2.ExpressMailFlatRate
                    Return "US Postal Express Mail Flat Rate"
                Case Shipping.ShippingMethodType2.ExpressMailSameDayAndFuture
                    Return "US Postal Express Mail Same Day and Future"
                Case Shipping.ShippingMethodType2.USPSBoundPrintedMatter
                    Return "US Postal Bound Printed Matter"
                Case Shipping.ShippingMethodType2.USPSGlobalExpressMail
                    Return "US Postal Global Express Mail"
                Case Shipping.ShippingMethodType2.USPSGlobalPriorityMail
                    Return "US Postal Global Priority Mail"
                Case Shipping.ShippingMethodType2.USPSLibraryMail
                    Return "US Postal Library Mail"
                Case Shipping.ShippingMethodType2.USPSParcelPost
                    Return "US Postal Parcel Post"
                Case Shipping.ShippingMethodType2.USPSPriorityMailFlatRateBox
                    Return "US Postal Priority Mail Flat Rate Box"
                Case Shipping.ShippingMethodType2.USPSPriorityMailFlatRateEnvelope
                    Return "US Postal Priority Mail Flat Rate Envelope"
                Case Shipping.ShippingMethodType2.USPSCustomMailFlats
                    Return "US Postal Custom Mail Flats"
                Case Shipping.ShippingMethodType2.CanadaPostRegularDomestic
                    Return "Canada Post Regular"
                Case Shipping.ShippingMethodType2.CanadaPostExpeditedDomestic
                    Return "Canada Post Expedited"
                Case Shipping.ShippingMethodType2.CanadaPostExpressDomestic
                    Return "Canada Post Xpresspost"
                Case Shipping.ShippingMethodType2.CanadaPostPriorityDomestic
                    Return "Canada Post Priority Courier"
                Case Shipping.ShippingMethodType2.CanadaPostPADomestic
                    Return "Canada Post Priority Courier (PA)"
                Case Shipping.ShippingMethodType2.CanadaPostSPDomestic
                    Return "Canada Post Small Packet"
                Case Shipping.ShippingMethodType2.CanadaPostSurfaceUS
                    Return "Canada Post Small Packet Surface USA"
                Case Shipping.ShippingMethodType2.CanadaPostAirUS
                    Return "Canada Post Small Packet Air USA"
                Case Shipping.ShippingMethodType2.CanadaPostExpeditedUS
                    Return "Canada Post Expedited USA"
                Case Shipping.ShippingMethodType2.CanadaPostExpressUS
                    Return "Canada Post Xpresspost USA"
                Case Shipping.ShippingMethodType2.CanadaPostSurfaceInternational
                    Return "Canada Post Surface International"
                Case Shipping.ShippingMethodType2.CanadaPostAirInternational
                    Return "Canada Post Air International"
                Case Shipping.ShippingMethodType2.CanadaPostRegularInternational
                    Return "Canada Post Regular International"
                Case Shipping.ShippingMethodType2.CanadaPostExpeditedInternational
                    Return "Canada Post Expedited International"
                Case Shipping.ShippingMethodType2.CanadaPostExpressInternational
                    Return "Canada Post Xpresspost International"
                Case Shipping.ShippingMethodType2.DHLGroundDomestic
                    Return "DHL Ground"
                Case Shipping.ShippingMethodType2.DHLExpressDomestic
                    Return "DHL Express"
                Case Shipping.ShippingMethodType2.DHLGroundExpressUS
                    Return "DHL Ground Express USA"
                Case Shipping.ShippingMethodType2.DHLExpressUS
                    Return "DHL Express USA"
                Case Shipping.ShippingMethodType2.DHLGroundInternational
                    Return "DHL Ground International"
                Case Shipping.ShippingMethodType2.DHLExpressInternational
                    Return "DHL Express International"
                Case Shipping.ShippingMethodType2.PurolatorGround
                    Return "Purolator Ground"
                Case Shipping.ShippingMethodType2.PurolatorExpress
                    Return "Purolator Express"
                Case Shipping.ShippingMethodType2.PurolatorExpress9AM
                    Return "Purolator Express 9AM"
                Case Shipping.ShippingMethodType2.PurolatorExpress1030AM
                    Return "Purolator Express 10:30AM"
                Case Shipping.ShippingMethodType2.PurolatorExpressEnvelope
                    Return "Purolator Express Envelope"
                Case Shipping.ShippingMethodType2.PurolatorExpressPack
                    Return "Purolator Express Pack"
                Case Shipping.ShippingMethodType2.PurolatorExpressBox
                    Return "Purolator Express Box"
                ' This is compared by its integer value, so it is reached only when no earlier
                ' Shipping.ShippingMethodType2 case has the same number.
                Case Interfaces.ShippingMethodType.ByItemCountMultiply
                    Return "By Item Count (Charge Per Item)"
            End Select
            ' A type with no name here is shown as its number in text, so a value of 999 yields
            ' "999" instead of an error.
            Return CStr(CInt(type))
        End Function

        ''' <summary>
        ''' The name of a shipping method type, as the admin lists it.
        ''' </summary>
        Public Shared Function GetShippingMethodTypeName(ByVal type As Interfaces.ShippingMethodType) As String
            ' The value passes through its integer, so members of the two enums that share a
            ' number get the same name.
            Return GetShippingMethodTypeName(CType(CInt(type), Shipping.ShippingMethodType2))
        End Function

    End Class

End Namespace
