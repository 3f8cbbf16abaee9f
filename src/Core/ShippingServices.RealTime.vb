Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Xml

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The carriers' live rates: whether the store is registered with UPS, the US Postal Service
    ''' and FedEx (from the settings their pages save), and what a carrier method costs an order.
    ''' </summary>
    Partial Public Class ShippingServices

        ''' <summary>
        ''' True when the store holds a UPS licence number with its UPS user name and password,
        ''' which the UPS licence page stores once UPS accepts the store.
        ''' </summary>
        Public Shared Function IsUpsRegistered() As Boolean
            ' Each setting is trimmed, so one holding only spaces counts as missing. All three are
            ' needed because GetUpsRate sends each of them with every rate request.
            Return WebAppSettings.ShippingUpsLicense.Trim.Length > 0 _
                AndAlso WebAppSettings.ShippingUpsUsername.Trim.Length > 0 _
                AndAlso WebAppSettings.ShippingUpsPassword.Trim.Length > 0
        End Function

        ''' <summary>
        ''' True when the US Postal settings page holds a user name and a password.
        ''' </summary>
        Public Shared Function IsUSPostalRegistered() As Boolean
            ' Both values are needed because GetUSPostalRate writes them as the USERID and
            ' PASSWORD attributes of every RateV4Request.
            Return WebAppSettings.ShippingUSPostalUsername.Trim.Length > 0 _
                AndAlso WebAppSettings.ShippingUSPostalPassword.Trim.Length > 0
        End Function

        ''' <summary>
        ''' True when the FedEx settings hold an account number and the meter number FedEx gave it.
        ''' </summary>
        Public Shared Function IsFedExRegistered() As Boolean
            ' GetFedExRate puts both numbers in the RequestHeader of every request. No other FedEx
            ' setting is checked here, and an empty drop-off type falls back to REGULARPICKUP in
            ' GetFedExRate.
            Return WebAppSettings.FedExAccountNumber.Trim.Length > 0 _
                AndAlso WebAppSettings.FedExMeterNumber.Trim.Length > 0
        End Function

        ''' <summary>
        ''' The carrier's rate for sending the order by the method: one package of the order's total
        ''' weight (pounds) from the store's contact address to the order's shipping address, asked
        ''' of UPS, the US Postal Service or FedEx by the method's type. Negative when there is no
        ''' rate: the store is not registered with the carrier, the carrier has no service for the
        ''' type, the carrier answers with an error, or it cannot be reached (logged).
        ''' </summary>
        Friend Shared Function GetRealTimeRate(ByVal method As Shipping.ShipMethod, ByVal order As Orders.Order) As Decimal
            ' A failure in any carrier call is caught here: an unreachable server, a timeout,
            ' malformed XML or an unparsable rate. It is logged and reaches the caller as -1
            ' rather than as an exception.
            Try
                ' Each carrier has its own run of ShippingMethodType2 values, so a range test
                ' picks the carrier. A type outside all three ranges, or a carrier that is not
                ' registered, falls through to -1.
                Select Case method.Type
                    ' The ranges compare numeric enum values, so every member between the two
                    ' bounds goes to that carrier's function. That function must map the member,
                    ' or it returns -1.
                    Case Shipping.ShippingMethodType2.FedExDomestic To Shipping.ShippingMethodType2.FedexGroundNationwide
                        If IsFedExRegistered() Then Return GetFedExRate(method.Type, order)
                    Case Shipping.ShippingMethodType2.UPS1DayAir To Shipping.ShippingMethodType2.UPSStandardGFDropoff
                        If IsUpsRegistered() Then Return GetUpsRate(method.Type, order)
                    Case Shipping.ShippingMethodType2.USPSLetter To Shipping.ShippingMethodType2.USPSCustomMailFlats
                        If IsUSPostalRegistered() Then Return GetUSPostalRate(method.Type, order)
                End Select
            Catch ex As Exception
                EventLog.LogEvent(ex)
            End Try
            ' Callers must test for a negative value, not for zero, because a zero parsed from a
            ' carrier's reply is returned as a rate.
            Return -1D
        End Function

#Region " UPS "

        ''' <summary>
        ''' UPS's rate through the online tools, with the rate settings of the UPS page (pickup type,
        ''' package type, residential).
        ''' </summary>
        Private Shared Function GetUpsRate(ByVal type As Shipping.ShippingMethodType2, ByVal order As Orders.Order) As Decimal
            ' A type in the UPS range without a UPS code stops here, before any settings are read
            ' or any request is built.
            Dim serviceCode As String = UpsServiceCode(type)
            If serviceCode.Length = 0 Then Return -1D

            ' The origin is always the store's contact address, whatever packages the order has.
            ' Only its postal code and country go to UPS.
            Dim origin As Contacts.Address = WebAppSettings.ContactAddress
            Dim request As New BVSoftware.UPS.OnlineTools.RateRequest
            request.AccessLicenseNumber = WebAppSettings.ShippingUpsLicense
            request.Username = WebAppSettings.ShippingUpsUsername
            request.Password = WebAppSettings.ShippingUpsPassword
            request.ServiceCode = serviceCode
            ' The setting holds one of the PickupType values, which are UPS's own pickup codes, so
            ' the number is sent as it is.
            request.PickupType = CInt(WebAppSettings.UpsRatesPickupType)
            request.Packaging = WebAppSettings.UpsRatesPackageType
            ' Either the UPS page setting or a residential Ground method type makes the quote
            ' residential. UPSGroundResidential is therefore quoted as residential even with the
            ' setting off.
            request.Residential = WebAppSettings.UpsRatesResidential OrElse IsUpsResidentialType(type)
            request.ShipperPostalCode = origin.PostalCode
            request.ShipperCountryCode = IsoCountry(origin.CountryCode)
            request.ShipToPostalCode = order.ShippingAddress.PostalCode
            request.ShipToCountryCode = IsoCountry(order.ShippingAddress.CountryCode)
            ' The whole order goes as one package of its total weight. The packages in
            ' bvc_OrderPackage play no part in the quote.
            request.Weight = order.TotalWeight
            ' Rate is read only when GetRate reports success against the configured server;
            ' otherwise the result is -1.
            If request.GetRate(WebAppSettings.ShippingUpsServer) Then Return request.Rate
            Return -1D
        End Function

        ''' <summary>
        ''' UPS's service code for a UPS method type; empty for the types UPS is not asked about.
        ''' </summary>
        Private Shared Function UpsServiceCode(ByVal type As Shipping.ShippingMethodType2) As String
            ' Several method types share one UPS code. UPSGround and UPSGroundResidential both
            ' send "03", and they differ only in the Residential flag set from
            ' IsUpsResidentialType.
            Select Case type
                Case Shipping.ShippingMethodType2.UPS1DayAir : Return "01"
                Case Shipping.ShippingMethodType2.UPS2ndDayAir : Return "02"
                Case Shipping.ShippingMethodType2.UPSGround, Shipping.ShippingMethodType2.UPSPuertoRico, _
                     Shipping.ShippingMethodType2.UPSGroundCA, Shipping.ShippingMethodType2.UPSGroundForward, _
                     Shipping.ShippingMethodType2.UPSGroundGF, Shipping.ShippingMethodType2.UPSGroundGFDropoff, _
                     Shipping.ShippingMethodType2.UPSGroundHazmat, Shipping.ShippingMethodType2.UPSGroundResidential, _
                     Shipping.ShippingMethodType2.UPSGroundResidentialCA, Shipping.ShippingMethodType2.UPSGroundResidentialDropoff, _
                     Shipping.ShippingMethodType2.UPSGroundResidentialGF, Shipping.ShippingMethodType2.UPSGroundResidentialGFDropoff
                    Return "03"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpress : Return "07"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpedited : Return "08"
                Case Shipping.ShippingMethodType2.UPSStandardToCanada, Shipping.ShippingMethodType2.UPSStandardDropoff, _
                     Shipping.ShippingMethodType2.UPSStandardGF, Shipping.ShippingMethodType2.UPSStandardGFDropoff
                    Return "11"
                Case Shipping.ShippingMethodType2.UPS3DaySelect, Shipping.ShippingMethodType2.UPS3DaySelectCanada : Return "12"
                Case Shipping.ShippingMethodType2.UPS1DayAirSaver : Return "13"
                Case Shipping.ShippingMethodType2.UPS1DayAirEarlyAM : Return "14"
                Case Shipping.ShippingMethodType2.UPSWorldWideExpressPlus : Return "54"
                Case Shipping.ShippingMethodType2.UPS2ndDayAirAM : Return "59"
                Case Shipping.ShippingMethodType2.UPSSaver : Return "65"
            End Select
            ' Types in the UPS range with no code here end up as -1 in GetUpsRate.
            Return ""
        End Function

        ''' <summary>
        ''' These five Ground types also map to "03" in UpsServiceCode. This list is used only to
        ''' force the Residential flag on the UPS request.
        ''' </summary>
        Private Shared Function IsUpsResidentialType(ByVal type As Shipping.ShippingMethodType2) As Boolean
            Select Case type
                Case Shipping.ShippingMethodType2.UPSGroundResidential, Shipping.ShippingMethodType2.UPSGroundResidentialCA, _
                     Shipping.ShippingMethodType2.UPSGroundResidentialDropoff, Shipping.ShippingMethodType2.UPSGroundResidentialGF, _
                     Shipping.ShippingMethodType2.UPSGroundResidentialGFDropoff
                    Return True
            End Select
            Return False
        End Function

#End Region

#Region " US Postal Service "

        ''' <summary>
        ''' The US Postal Service's domestic rate (RateV4 request to WebAppSettings.ShippingUSPostalServer);
        ''' none for an address outside the US.
        ''' </summary>
        Private Shared Function GetUSPostalRate(ByVal type As Shipping.ShippingMethodType2, ByVal order As Orders.Order) As Decimal
            ' The Select fills these three values. An unset container is still sent as an empty
            ' Container element.
            Dim service As String = ""
            Dim firstClassType As String = ""
            Dim container As String = ""
            Select Case type
                ' Only the three First-Class types set FirstClassMailType, and the element is
                ' written only when it is set.
                Case Shipping.ShippingMethodType2.USPSLetter : service = "FIRST CLASS" : firstClassType = "LETTER"
                Case Shipping.ShippingMethodType2.FirstClassMail : service = "FIRST CLASS" : firstClassType = "FLAT"
                Case Shipping.ShippingMethodType2.FirstClassMailParcel : service = "FIRST CLASS" : firstClassType = "PARCEL"
                Case Shipping.ShippingMethodType2.PriorityMail : service = "PRIORITY"
                ' This type uses a different service name but the same medium box as
                ' USPSPriorityMailFlatRateBox.
                Case Shipping.ShippingMethodType2.PriorityMailCommercialFlatRate : service = "PRIORITY COMMERCIAL" : container = "MD FLAT RATE BOX"
                Case Shipping.ShippingMethodType2.PriorityMailSmallFlatRate : service = "PRIORITY" : container = "SM FLAT RATE BOX"
                Case Shipping.ShippingMethodType2.PriorityMailLargeFlatRate : service = "PRIORITY" : container = "LG FLAT RATE BOX"
                Case Shipping.ShippingMethodType2.USPSPriorityMailFlatRateBox : service = "PRIORITY" : container = "MD FLAT RATE BOX"
                Case Shipping.ShippingMethodType2.USPSPriorityMailFlatRateEnvelope : service = "PRIORITY" : container = "FLAT RATE ENVELOPE"
                Case Shipping.ShippingMethodType2.MediaMail : service = "MEDIA"
                Case Shipping.ShippingMethodType2.USPSLibraryMail : service = "LIBRARY"
                Case Shipping.ShippingMethodType2.USPSBoundPrintedMatter : service = "BPM"
                Case Shipping.ShippingMethodType2.USPSParcelPost : service = "PARCEL"
                Case Shipping.ShippingMethodType2.ExpressMail : service = "EXPRESS"
                Case Shipping.ShippingMethodType2.ExpressMailFlatRate : service = "EXPRESS" : container = "FLAT RATE ENVELOPE"
                Case Shipping.ShippingMethodType2.ExpressMailSameDayAndFuture : service = "EXPRESS SH"
            End Select
            ' Types in the US Postal range that are not listed above get no rate and make no
            ' request.
            If service.Length = 0 Then Return -1D
            Dim country As String = IsoCountry(order.ShippingAddress.CountryCode)
            ' An empty country code gives an empty ISO code and is quoted as domestic. Any other
            ' country than US returns -1 before a request is made.
            If country.Length > 0 AndAlso country <> "US" Then Return -1D

            ' The weight is split into whole pounds and ounces rounded to one decimal. For
            ' example, 2.25 lb sends Pounds 2 and Ounces 4.0, and 0.3 lb sends 0 and 4.8.
            Dim pounds As Integer = CInt(Math.Floor(order.TotalWeight))
            Dim ounces As Decimal = Math.Round((order.TotalWeight - pounds) * 16D, 1)

            ' There is no WriteStartDocument, so no XML declaration is written. The request is the
            ' bare element that goes into the XML query parameter.
            Dim sw As New StringWriter(CultureInfo.InvariantCulture)
            Dim w As New XmlTextWriter(sw)
            w.WriteStartElement("RateV4Request")
            w.WriteAttributeString("USERID", WebAppSettings.ShippingUSPostalUsername)
            w.WriteAttributeString("PASSWORD", WebAppSettings.ShippingUSPostalPassword)
            w.WriteElementString("Revision", "2")
            w.WriteStartElement("Package")
            w.WriteAttributeString("ID", "1")
            w.WriteElementString("Service", service)
            If firstClassType.Length > 0 Then w.WriteElementString("FirstClassMailType", firstClassType)
            ' Zip5 keeps only the first five characters, so "12345-6789" is sent as "12345".
            w.WriteElementString("ZipOrigination", Zip5(WebAppSettings.ContactAddress.PostalCode))
            w.WriteElementString("ZipDestination", Zip5(order.ShippingAddress.PostalCode))
            w.WriteElementString("Pounds", pounds.ToString(CultureInfo.InvariantCulture))
            w.WriteElementString("Ounces", ounces.ToString(CultureInfo.InvariantCulture))
            w.WriteElementString("Container", container)
            w.WriteElementString("Size", "REGULAR")
            w.WriteElementString("Machinable", "true")
            ' These two calls close Package and then RateV4Request. The Flush is needed before
            ' sw.ToString so that all the written text is in the string.
            w.WriteEndElement()
            w.WriteEndElement()
            w.Flush()

            ' The request is a GET with the URL-encoded XML in the query string. The API=RateV4
            ' parameter must match the request element name.
            Dim url As String = WebAppSettings.ShippingUSPostalServer & "?API=RateV4&XML=" & HttpUtility.UrlEncode(sw.ToString())
            Dim req As WebRequest = WebRequest.Create(url)
            ' A timeout after 30 seconds throws a WebException, which GetRealTimeRate logs before
            ' returning -1.
            req.Timeout = 30000
            Dim reply As String
            Using res As WebResponse = req.GetResponse()
                Using reader As New StreamReader(res.GetResponseStream())
                    reply = reader.ReadToEnd()
                End Using
            End Using

            Dim doc As New XmlDocument
            ' With no resolver, any DTD or external reference in the reply is not fetched while
            ' loading.
            doc.XmlResolver = Nothing
            doc.LoadXml(reply)
            ' The path is absolute, so a reply with a different root element, or with no Rate for
            ' the package, gives -1.
            Dim rate As XmlNode = doc.SelectSingleNode("/RateV4Response/Package/Postage/Rate")
            If rate Is Nothing Then Return -1D
            ' The invariant culture makes "12.34" parse the same under any server culture. A
            ' non-numeric rate throws and is logged by the caller.
            Return Decimal.Parse(rate.InnerText, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Zip5(ByVal postalCode As String) As String
            ' Concatenating "" turns Nothing into an empty string before Trim.
            postalCode = (postalCode & "").Trim
            If postalCode.Length > 5 Then Return postalCode.Substring(0, 5)
            Return postalCode
        End Function

#End Region

#Region " FedEx "

        ''' <summary>
        ''' FedEx's rate (FDXRateRequest posted to WebAppSettings.FedExServiceURL), with the drop-off
        ''' type and residential setting of the FedEx page; the net charge of the reply.
        ''' </summary>
        Private Shared Function GetFedExRate(ByVal type As Shipping.ShippingMethodType2, ByVal order As Orders.Order) As Decimal
            ' Types in the FedEx range that FedExService does not map return -1 before any
            ' request.
            Dim service As String = FedExService(type)
            If service.Length = 0 Then Return -1D
            ' The carrier code must match the service: FDXG for the two ground services, FDXE for
            ' all the others.
            Dim carrier As String = "FDXE"
            If service = "FEDEXGROUND" OrElse service = "GROUNDHOMEDELIVERY" Then carrier = "FDXG"
            ' Home delivery is always quoted as residential. Other services are residential only
            ' when the FedEx page setting is on.
            Dim residential As Boolean = WebAppSettings.FedExAlwaysUseResidential OrElse service = "GROUNDHOMEDELIVERY"
            Dim dropoff As String = WebAppSettings.FedExDropOffType
            If dropoff.Length = 0 Then dropoff = "REGULARPICKUP"
            Dim origin As Contacts.Address = WebAppSettings.ContactAddress

            Dim stream As New MemoryStream()
            Dim w As New XmlTextWriter(stream, System.Text.Encoding.UTF8)
            ' WriteStartDocument writes the XML declaration with the writer's UTF-8 encoding.
            w.WriteStartDocument()
            w.WriteStartElement("FDXRateRequest")
            w.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
            w.WriteAttributeString("xsi:noNamespaceSchemaLocation", "FDXRateRequest.xsd")
            w.WriteStartElement("RequestHeader")
            ' The order's ID is sent as the customer transaction identifier.
            w.WriteElementString("CustomerTransactionIdentifier", order.ID.ToString(CultureInfo.InvariantCulture))
            w.WriteElementString("AccountNumber", WebAppSettings.FedExAccountNumber)
            w.WriteElementString("MeterNumber", WebAppSettings.FedExMeterNumber)
            w.WriteElementString("CarrierCode", carrier)
            w.WriteEndElement()
            ' The ship date is the server's current date, formatted as yyyy-MM-dd with invariant
            ' digits.
            w.WriteElementString("ShipDate", DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            w.WriteElementString("DropoffType", dropoff)
            w.WriteElementString("Service", service)
            w.WriteElementString("Packaging", "YOURPACKAGING")
            w.WriteElementString("WeightUnits", "LBS")
            ' Decimal Math.Round rounds halves to even, so 2.25 lb is sent as "2.2" and 2.35 lb as
            ' "2.4". A weight under 0.05 lb is sent as "0.0".
            w.WriteElementString("Weight", Math.Round(order.TotalWeight, 1).ToString("0.0", CultureInfo.InvariantCulture))
            w.WriteStartElement("OriginAddress")
            w.WriteElementString("PostalCode", origin.PostalCode)
            w.WriteElementString("CountryCode", IsoCountry(origin.CountryCode))
            w.WriteEndElement()
            w.WriteStartElement("DestinationAddress")
            w.WriteElementString("PostalCode", order.ShippingAddress.PostalCode)
            w.WriteElementString("CountryCode", IsoCountry(order.ShippingAddress.CountryCode))
            w.WriteEndElement()
            w.WriteStartElement("Payment")
            w.WriteElementString("PayorType", "SENDER")
            w.WriteEndElement()
            ' SpecialServices is written only for residential quotes. It is placed after Payment
            ' and before PackageCount.
            If residential Then
                w.WriteStartElement("SpecialServices")
                w.WriteElementString("ResidentialDelivery", "1")
                w.WriteEndElement()
            End If
            w.WriteElementString("PackageCount", "1")
            w.WriteEndElement()
            w.WriteEndDocument()
            w.Flush()
            ' The writer is flushed first, so ToArray holds every byte. The ContentLength set
            ' below comes from this array and matches what is written.
            Dim body() As Byte = stream.ToArray()

            Dim req As WebRequest = WebRequest.Create(WebAppSettings.FedExServiceURL)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength must be set before GetRequestStream opens the body.
            req.ContentLength = body.Length
            req.Timeout = 30000
            Using s As Stream = req.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
            Dim reply As String
            Using res As WebResponse = req.GetResponse()
                ' Byte-order-mark detection is on, so a mark in the reply overrides the UTF-8
                ' default.
                Using reader As New StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8, True)
                    reply = reader.ReadToEnd()
                End Using
            End Using

            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(reply)
            ' The result is the discounted net charge. A reply without it, for example one
            ' carrying an error instead, gives -1.
            Dim net As XmlNode = doc.SelectSingleNode("/FDXRateReply/EstimatedCharges/DiscountedCharges/NetCharge")
            If net Is Nothing Then Return -1D
            Return Decimal.Parse(net.InnerText, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' FedEx's service name for a FedEx method type; empty for the types FedEx is not asked about.
        ''' </summary>
        Private Shared Function FedExService(ByVal type As Shipping.ShippingMethodType2) As String
            Select Case type
                ' FedExExpress is quoted as priority overnight, the same as
                ' FedExPriorityOvernight.
                Case Shipping.ShippingMethodType2.FedExPriorityOvernight, Shipping.ShippingMethodType2.FedExExpress : Return "PRIORITYOVERNIGHT"
                Case Shipping.ShippingMethodType2.FedExStandardOvernight : Return "STANDARDOVERNIGHT"
                Case Shipping.ShippingMethodType2.FedExFirstOvernight : Return "FIRSTOVERNIGHT"
                Case Shipping.ShippingMethodType2.FedEx2Day : Return "FEDEX2DAY"
                Case Shipping.ShippingMethodType2.FedEx2DayAM : Return "FEDEX2DAYAM"
                Case Shipping.ShippingMethodType2.FedExExpressSaver : Return "FEDEXEXPRESSSAVER"
                ' FedExDomestic, the lower bound of the FedEx range, is quoted as ground.
                Case Shipping.ShippingMethodType2.FedExGround, Shipping.ShippingMethodType2.FedexGroundNationwide, _
                     Shipping.ShippingMethodType2.FedExDomestic
                    Return "FEDEXGROUND"
                ' All four home-delivery variants send one service name. GetFedExRate then uses
                ' carrier FDXG and marks the quote residential.
                Case Shipping.ShippingMethodType2.FedexGroundHomeDelivery, Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEvening, _
                     Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEveningNationwide, Shipping.ShippingMethodType2.FedexGroundHomeDeliveryNationwide
                    Return "GROUNDHOMEDELIVERY"
                Case Shipping.ShippingMethodType2.FedExInternational, Shipping.ShippingMethodType2.FedExEuroIntDistEconomy : Return "INTERNATIONALECONOMY"
                Case Shipping.ShippingMethodType2.FedExEuroIntPriority, Shipping.ShippingMethodType2.FedExEuroIntDistPriority, _
                     Shipping.ShippingMethodType2.FedExEuroIntDoorToDoor
                    Return "INTERNATIONALPRIORITY"
                Case Shipping.ShippingMethodType2.FedExEuroInt1stClass : Return "INTERNATIONALFIRST"
            End Select
            ' Any other type in the FedEx range gets no rate.
            Return ""
        End Function

#End Region

        ''' <summary>
        ''' The two-letter ISO code of a country the store keys by culture code ("en-US" gives "US").
        ''' </summary>
        Private Shared Function IsoCountry(ByVal countryCode As String) As String
            ' Concatenating "" makes Nothing count as empty, so GetISOCode is never asked about a
            ' missing code. The empty result lets GetUSPostalRate treat the address as domestic.
            If (countryCode & "").Length = 0 Then Return ""
            Return ContentServices.Countries.GetISOCode(countryCode)
        End Function

    End Class

End Namespace
