' Stand-in for FedEx's XML gateway (https://gateway.fedex.com/GatewayDC), which fedexmeter.aspx
' posts its meter number request to and ShippingServices.GetRealTimeRate its rate requests. Served
' on this machine from stubs/services/ (see scripts/apache-services.conf; stubs/services/web.config
' maps the path GatewayDC to this handler); the store reaches it through its web.config
' (system.net/webRequestModules sends the HTTPS address as plain HTTP, system.net/defaultProxy
' takes that here).
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Xml

Namespace StandIns

    ''' <summary>
    ''' Answers the XML document posted to it, by its root element:
    ''' FDXSubscriptionRequest gets an FDXSubscriptionReply holding a meter number worked out from
    ''' the request's account number and postal code (or an Error when the account number is not
    ''' all digits), and every such request is recorded in App_Data/fedex-meter-requests.txt;
    ''' FDXRateRequest gets an FDXRateReply whose charges are worked out from the service, weight,
    ''' zone (from the two postal codes), drop-off type and residential flag (or an Error).
    ''' </summary>
    Public Class FedExGatewayHandler
        Implements IHttpHandler

        Private Shared ReadOnly FileLock As New Object()
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using

            Dim reply As String
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            Try
                doc.LoadXml(body)
            Catch ex As XmlException
                doc = Nothing
            End Try
            If doc Is Nothing Then
                reply = "<Error><Code>100</Code><Message>The request is not an XML document.</Message></Error>"
            Else
                Select Case doc.DocumentElement.Name
                    Case "FDXSubscriptionRequest"
                        reply = Subscribe(doc.DocumentElement, body, context)
                    Case "FDXRateRequest"
                        reply = Rate(doc.DocumentElement)
                    Case Else
                        reply = "<Error><Code>101</Code><Message>Unknown request " & Esc(doc.DocumentElement.Name) & ".</Message></Error>"
                End Select
            End If

            context.Response.ContentType = "text/xml"
            context.Response.ContentEncoding = Encoding.UTF8
            context.Response.Write("<?xml version=""1.0"" encoding=""UTF-8""?>" & reply)
        End Sub

        ''' <summary>
        ''' The meter number for an account at a postal code: seven digits, the same for the same
        ''' two values.
        ''' </summary>
        Public Shared Function MeterNumberFor(ByVal accountNumber As String, ByVal postalCode As String) As String
            Dim h As Long = 17
            For Each c As Char In accountNumber & "|" & postalCode.ToUpperInvariant()
                h = (h * 31 + AscW(c)) Mod 9000000
            Next
            Return CStr(1000000 + h)
        End Function

        Private Function Subscribe(ByVal root As XmlElement, ByVal body As String, ByVal context As HttpContext) As String
            Dim account As String = Value(root, "RequestHeader/AccountNumber")
            Dim postalCode As String = Value(root, "Address/PostalCode")
            Dim reply As String
            Dim result As String
            If Not IsDigits(account) Then
                result = "refused: invalid account number"
                reply = "<FDXSubscriptionReply><ReplyHeader /><Error><Code>1010</Code><Message>Invalid account number: " & Esc(account) & "</Message></Error></FDXSubscriptionReply>"
            Else
                Dim meter As String = MeterNumberFor(account, postalCode)
                result = "meter number " & meter
                reply = "<FDXSubscriptionReply><ReplyHeader /><MeterNumber>" & meter & "</MeterNumber><SubscribedService>FedEx Express</SubscribedService><SubscribedService>FedEx Ground</SubscribedService></FDXSubscriptionReply>"
            End If

            Dim record As String = "time: " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv) & vbLf & _
                "account: " & account & vbLf & _
                "person: " & Value(root, "Contact/PersonName") & vbLf & _
                "postalCode: " & postalCode & vbLf & _
                "result: " & result & vbLf & _
                "request:" & vbLf & body.Trim() & vbLf & vbLf
            SyncLock FileLock
                File.AppendAllText(context.Server.MapPath("~/App_Data/fedex-meter-requests.txt"), record)
            End SyncLock
            Return reply
        End Function

        Private Function Rate(ByVal root As XmlElement) As String
            Dim account As String = Value(root, "RequestHeader/AccountNumber")
            Dim meter As String = Value(root, "RequestHeader/MeterNumber")
            If Not IsDigits(account) Then Return RateError("1010", "Invalid account number: " & account)
            If Not IsDigits(meter) Then Return RateError("1011", "Invalid meter number: " & meter)

            Dim service As String = Value(root, "Service")
            Dim factor As Decimal
            Select Case service
                Case "FEDEXGROUND" : factor = 1D
                Case "GROUNDHOMEDELIVERY" : factor = 1.1D
                Case "FEDEXEXPRESSSAVER" : factor = 2D
                Case "FEDEX2DAY" : factor = 2.4D
                Case "FEDEX2DAYAM" : factor = 2.7D
                Case "STANDARDOVERNIGHT" : factor = 3.3D
                Case "PRIORITYOVERNIGHT" : factor = 3.8D
                Case "FIRSTOVERNIGHT" : factor = 5D
                Case "INTERNATIONALECONOMY" : factor = 3.5D
                Case "INTERNATIONALPRIORITY" : factor = 4.2D
                Case "INTERNATIONALFIRST" : factor = 5.5D
                Case Else : Return RateError("2010", "Invalid service: " & service)
            End Select

            Dim weight As Decimal
            If Not Decimal.TryParse(Value(root, "Weight"), NumberStyles.Number, Inv, weight) OrElse weight <= 0 Then
                Return RateError("2020", "Invalid weight: " & Value(root, "Weight"))
            End If
            Dim billed As Decimal = Math.Max(1D, Math.Ceiling(weight))

            Dim zone As Integer = ZoneFor(Value(root, "OriginAddress/PostalCode"), Value(root, "OriginAddress/CountryCode"), _
                                          Value(root, "DestinationAddress/PostalCode"), Value(root, "DestinationAddress/CountryCode"))
            If zone < 0 Then Return RateError("2030", "Invalid origin or destination postal code.")

            Dim baseCharge As Decimal = Math.Round((5.5D + zone * 0.6D + billed * (0.35D + 0.1D * zone)) * factor, 2)
            Dim surcharge As Decimal = 0D
            If Value(root, "SpecialServices/ResidentialDelivery") = "1" OrElse Value(root, "SpecialServices/ResidentialDelivery").ToLowerInvariant() = "true" Then surcharge += 2.4D
            If Value(root, "DropoffType") = "REQUESTCOURIER" Then surcharge += 4D

            Return "<FDXRateReply><ReplyHeader /><EstimatedCharges>" & _
                "<RateZone>" & zone & "</RateZone>" & _
                "<BilledWeight>" & billed.ToString("0.0", Inv) & "</BilledWeight>" & _
                "<CurrencyCode>USD</CurrencyCode>" & _
                "<DiscountedCharges><BaseCharge>" & baseCharge.ToString("0.00", Inv) & "</BaseCharge>" & _
                "<TotalDiscount>0.00</TotalDiscount>" & _
                "<TotalSurcharge>" & surcharge.ToString("0.00", Inv) & "</TotalSurcharge>" & _
                "<NetCharge>" & (baseCharge + surcharge).ToString("0.00", Inv) & "</NetCharge></DiscountedCharges>" & _
                "</EstimatedCharges></FDXRateReply>"
        End Function

        ''' <summary>
        ''' The zone between two places: within the US from the distance between the first three
        ''' digits of the ZIP codes (2 to 8), from or to another country 9; -1 when a US ZIP code
        ''' does not start with three digits.
        ''' </summary>
        Private Shared Function ZoneFor(ByVal fromPostal As String, ByVal fromCountry As String, ByVal toPostal As String, ByVal toCountry As String) As Integer
            If fromCountry = "" Then fromCountry = "US"
            If toCountry = "" Then toCountry = "US"
            If fromCountry <> "US" OrElse toCountry <> "US" Then Return 9
            If fromPostal.Length < 3 OrElse toPostal.Length < 3 OrElse Not IsDigits(fromPostal.Substring(0, 3)) OrElse Not IsDigits(toPostal.Substring(0, 3)) Then Return -1
            Return 2 + Math.Min(6, Math.Abs(CInt(fromPostal.Substring(0, 3)) - CInt(toPostal.Substring(0, 3))) \ 100)
        End Function

        Private Shared Function RateError(ByVal code As String, ByVal message As String) As String
            Return "<FDXRateReply><ReplyHeader /><Error><Code>" & code & "</Code><Message>" & Esc(message) & "</Message></Error></FDXRateReply>"
        End Function

        Private Shared Function Value(ByVal root As XmlElement, ByVal path As String) As String
            Dim node As XmlNode = root.SelectSingleNode(path)
            If node Is Nothing Then Return ""
            Return node.InnerText.Trim()
        End Function

        Private Shared Function IsDigits(ByVal s As String) As Boolean
            If s.Length = 0 Then Return False
            For Each c As Char In s
                If c < "0"c OrElse c > "9"c Then Return False
            Next
            Return True
        End Function

        Private Shared Function Esc(ByVal s As String) As String
            Return System.Security.SecurityElement.Escape(s)
        End Function

    End Class

End Namespace
