' Stand-in for UPS's XML tracking tool (https://onlinetools.ups.com/ups.app/xml/Track: the
' ShippingUpsServer setting followed by "Track"), which Track.aspx posts an AccessRequest and a
' TrackRequest to. Served on this machine from stubs/services/ (see scripts/apache-services.conf;
' stubs/services/web.config maps the path Track to this handler); the store reaches it through its
' web.config (system.net/webRequestModules sends the HTTPS address as plain HTTP,
' system.net/defaultProxy takes that here). Nothing is canned: the shipment is worked out from the
' tracking number, the same for the same number.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Xml

Namespace StandIns

    ''' <summary>
    ''' Answers a TrackRequest with a TrackResponse. A request without the three credentials of
    ''' the AccessRequest, or with a tracking number that is not "1Z" and 16 letters or digits, gets
    ''' ResponseStatusCode 0 and an Error. Otherwise the shipment comes from the number: the
    ''' shipper number is its characters 3 to 8, the service its characters 9 and 10 (01 NEXT DAY
    ''' AIR, 02 2ND DAY AIR, 03 GROUND, 12 3 DAY SELECT, 13 NEXT DAY AIR SAVER, 14 NEXT DAY AIR
    ''' EARLY A.M., 59 2ND DAY AIR A.M., any other GROUND), and a hash of it picks the pickup date,
    ''' the places, two to four activities (newest first) and whether the package is delivered.
    ''' </summary>
    Public Class UpsTrackHandler
        Implements IHttpHandler

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Shared ReadOnly Places()() As String = { _
            New String() {"ATLANTA", "GA", "30301"}, New String() {"LOUISVILLE", "KY", "40201"}, _
            New String() {"CHICAGO", "IL", "60601"}, New String() {"DALLAS", "TX", "75201"}, _
            New String() {"DENVER", "CO", "80201"}, New String() {"PHILADELPHIA", "PA", "19101"}, _
            New String() {"SEATTLE", "WA", "98101"}, New String() {"MEMPHIS", "TN", "38101"}}
        Private Shared ReadOnly Signers() As String = {"SMITH", "JONES", "GARCIA", "MILLER", "FRONT DESK"}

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
            context.Response.ContentType = "text/xml"
            context.Response.Write("<?xml version=""1.0""?>" & Answer(body))
        End Sub

        Private Function Answer(ByVal body As String) As String
            ' The body holds two XML documents, each with its own declaration.
            Dim access As XmlElement = Document(body, "AccessRequest")
            Dim track As XmlElement = Document(body, "TrackRequest")
            If track Is Nothing Then Return ErrorXml("10001", "The XML document is not well formed")
            If access Is Nothing OrElse Value(access, "AccessLicenseNumber") = "" OrElse Value(access, "UserId") = "" OrElse Value(access, "Password") = "" Then
                Return ErrorXml("250002", "Invalid Authentication Information.")
            End If

            Dim number As String = Value(track, "TrackingNumber").ToUpperInvariant()
            If Not IsUpsNumber(number) Then Return ErrorXml("151018", "Invalid tracking number")

            Dim h As Integer = Hash(number)
            Dim origin() As String = Places(h Mod Places.Length)
            Dim destination() As String = Places((h \ 7 + 3) Mod Places.Length)
            If destination(0) = origin(0) Then destination = Places((h \ 7 + 4) Mod Places.Length)
            Dim pickup As DateTime = New DateTime(2024, 1, 1).AddDays(h Mod 300)
            Dim activityCount As Integer = 2 + (h \ 11) Mod 3
            Dim delivered As Boolean = ((h \ 13) Mod 2 = 0)

            Dim sb As New StringBuilder()
            sb.Append("<TrackResponse><Response><TransactionReference><CustomerContext>" & Esc(Value(track, "Request/TransactionReference/CustomerContext")) & "</CustomerContext>")
            sb.Append("<XpciVersion>1.0001</XpciVersion></TransactionReference>")
            sb.Append("<ResponseStatusCode>1</ResponseStatusCode><ResponseStatusDescription>Success</ResponseStatusDescription></Response>")
            sb.Append("<Shipment>")
            sb.Append("<Shipper><ShipperNumber>" & number.Substring(2, 6) & "</ShipperNumber></Shipper>")
            sb.Append("<ShipTo><Address><AddressLine1>" & (100 + h Mod 900) & " MAIN ST</AddressLine1>")
            sb.Append("<City>" & destination(0) & "</City><StateProvinceCode>" & destination(1) & "</StateProvinceCode>")
            sb.Append("<PostalCode>" & destination(2) & "</PostalCode><CountryCode>US</CountryCode></Address></ShipTo>")
            Dim serviceCode As String = number.Substring(8, 2)
            sb.Append("<Service><Code>0" & serviceCode & "</Code><Description>" & ServiceName(serviceCode) & "</Description></Service>")
            sb.Append("<ShipmentIdentificationNumber>" & number & "</ShipmentIdentificationNumber>")
            sb.Append("<PickUpDate>" & pickup.ToString("yyyyMMdd", Inv) & "</PickUpDate>")
            If Not delivered Then
                sb.Append("<ScheduledDeliveryDate>" & pickup.AddDays(activityCount).ToString("yyyyMMdd", Inv) & "</ScheduledDeliveryDate>")
            End If
            sb.Append("<Package><TrackingNumber>" & number & "</TrackingNumber>")
            ' Newest first: the last activity is the delivery (or the latest scan on the way).
            For i As Integer = activityCount - 1 To 0 Step -1
                Dim at As DateTime = pickup.AddDays(i).AddHours(8 + (h + i * 5) Mod 10).AddMinutes((h + i * 17) Mod 60).AddSeconds((h + i) Mod 60)
                Dim place() As String
                Dim statusCode As String
                Dim statusText As String
                Dim locationText As String = ""
                Dim signer As String = ""
                If i = 0 Then
                    place = origin : statusCode = "P" : statusText = "PICKUP SCAN"
                ElseIf i = activityCount - 1 AndAlso delivered Then
                    place = destination : statusCode = "D" : statusText = "DELIVERED"
                    locationText = "FRONT DOOR" : signer = Signers(h Mod Signers.Length)
                ElseIf i = activityCount - 1 Then
                    place = destination : statusCode = "I" : statusText = "ARRIVAL SCAN"
                Else
                    place = Places((h \ 5 + i) Mod Places.Length) : statusCode = "I" : statusText = "DEPARTURE SCAN"
                End If
                sb.Append("<Activity><ActivityLocation><Address><City>" & place(0) & "</City><StateProvinceCode>" & place(1) & "</StateProvinceCode>")
                sb.Append("<PostalCode>" & place(2) & "</PostalCode><CountryCode>US</CountryCode></Address>")
                If locationText <> "" Then sb.Append("<Code>ML</Code><Description>" & locationText & "</Description>")
                If signer <> "" Then sb.Append("<SignedForByName>" & signer & "</SignedForByName>")
                sb.Append("</ActivityLocation>")
                sb.Append("<Status><StatusType><Code>" & statusCode & "</Code><Description>" & statusText & "</Description></StatusType><StatusCode><Code>" & statusCode & "F</Code></StatusCode></Status>")
                sb.Append("<Date>" & at.ToString("yyyyMMdd", Inv) & "</Date><Time>" & at.ToString("HHmmss", Inv) & "</Time></Activity>")
            Next
            sb.Append("</Package></Shipment></TrackResponse>")
            Return sb.ToString()
        End Function

        Private Shared Function ServiceName(ByVal code As String) As String
            Select Case code
                Case "01" : Return "NEXT DAY AIR"
                Case "02" : Return "2ND DAY AIR"
                Case "12" : Return "3 DAY SELECT"
                Case "13" : Return "NEXT DAY AIR SAVER"
                Case "14" : Return "NEXT DAY AIR EARLY A.M."
                Case "59" : Return "2ND DAY AIR A.M."
                Case Else : Return "GROUND"
            End Select
        End Function

        ''' <summary>
        ''' The document of the body whose root element is rootName, or Nothing.
        ''' </summary>
        Private Shared Function Document(ByVal body As String, ByVal rootName As String) As XmlElement
            Dim start As Integer = body.IndexOf("<" & rootName, StringComparison.Ordinal)
            If start < 0 Then Return Nothing
            Dim closing As String = "</" & rootName & ">"
            Dim finish As Integer = body.IndexOf(closing, start, StringComparison.Ordinal)
            If finish < 0 Then Return Nothing
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            Try
                doc.LoadXml(body.Substring(start, finish + closing.Length - start))
            Catch ex As XmlException
                Return Nothing
            End Try
            Return doc.DocumentElement
        End Function

        Private Shared Function IsUpsNumber(ByVal number As String) As Boolean
            If number.Length <> 18 OrElse Not number.StartsWith("1Z", StringComparison.Ordinal) Then Return False
            For Each c As Char In number
                If Not ((c >= "0"c AndAlso c <= "9"c) OrElse (c >= "A"c AndAlso c <= "Z"c)) Then Return False
            Next
            Return True
        End Function

        Private Shared Function Hash(ByVal s As String) As Integer
            Dim h As Long = 7
            For Each c As Char In s
                h = (h * 31 + AscW(c)) Mod 1000003
            Next
            Return CInt(h)
        End Function

        Private Shared Function ErrorXml(ByVal code As String, ByVal description As String) As String
            Return "<TrackResponse><Response><TransactionReference><XpciVersion>1.0001</XpciVersion></TransactionReference>" & _
                "<ResponseStatusCode>0</ResponseStatusCode><ResponseStatusDescription>Failure</ResponseStatusDescription>" & _
                "<Error><ErrorSeverity>Hard</ErrorSeverity><ErrorCode>" & code & "</ErrorCode><ErrorDescription>" & Esc(description) & "</ErrorDescription></Error>" & _
                "</Response></TrackResponse>"
        End Function

        Private Shared Function Value(ByVal root As XmlElement, ByVal path As String) As String
            Dim node As XmlNode = root.SelectSingleNode(path)
            If node Is Nothing Then Return ""
            Return node.InnerText.Trim()
        End Function

        Private Shared Function Esc(ByVal s As String) As String
            Return System.Security.SecurityElement.Escape(s)
        End Function

    End Class

End Namespace
