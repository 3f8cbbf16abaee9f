' Stand-in for the US Postal Service's rate web tool (http://production.shippingapis.com/ShippingAPI.dll,
' the default of the ShippingUSPostalServer setting), which ShippingServices.GetRealTimeRate asks
' for US Postal rates. Served on this machine from stubs/services/ (see scripts/apache-services.conf;
' stubs/services/web.config maps the path ShippingAPI.dll to this handler); the store reaches it
' through the system.net/defaultProxy setting of its web.config.
Imports System.Globalization
Imports System.Web
Imports System.Xml

Namespace StandIns

    ''' <summary>
    ''' Answers API=RateV4 with the request in the XML parameter: a RateV4Response with one
    ''' Package per package asked for, its postage worked out from the service, container, weight
    ''' and the zone between the two ZIP codes; an Error instead when the USERID is missing or the
    ''' API is not RateV4, and an Error inside a Package the stand-in cannot rate.
    ''' </summary>
    Public Class UspsShippingApiHandler
        Implements IHttpHandler

        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            context.Response.ContentType = "text/xml"
            context.Response.Write("<?xml version=""1.0"" encoding=""UTF-8""?>" & Answer(context.Request.Params("API") & "", context.Request.Params("XML") & ""))
        End Sub

        Private Function Answer(ByVal api As String, ByVal xml As String) As String
            If api <> "RateV4" Then Return ErrorXml("80040B19", "API " & api & " is not available on this server.")
            Dim doc As New XmlDocument()
            doc.XmlResolver = Nothing
            Try
                doc.LoadXml(xml)
            Catch ex As XmlException
                Return ErrorXml("80040B19", "XML Syntax Error: " & ex.Message)
            End Try
            Dim root As XmlElement = doc.DocumentElement
            If root.Name <> "RateV4Request" Then Return ErrorXml("80040B19", "Expected a RateV4Request.")
            ' This stub accepts any non-empty USERID, whereas the real USPS Web Tools service
            ' checks the ID against its registered accounts and rejects unknown ones.
            If root.GetAttribute("USERID").Trim().Length = 0 Then
                Return ErrorXml("80040B1A", "Authorization failure.  Perhaps username and/or password is incorrect.")
            End If

            Dim sb As New System.Text.StringBuilder("<RateV4Response>")
            For Each pkg As XmlElement In root.SelectNodes("Package")
                sb.Append(RatePackage(pkg))
            Next
            sb.Append("</RateV4Response>")
            Return sb.ToString()
        End Function

        Private Function RatePackage(ByVal pkg As XmlElement) As String
            Dim id As String = Esc(pkg.GetAttribute("ID"))
            Dim service As String = Value(pkg, "Service").ToUpperInvariant()
            Dim container As String = Value(pkg, "Container").ToUpperInvariant()
            Dim fromZip As String = Value(pkg, "ZipOrigination")
            Dim toZip As String = Value(pkg, "ZipDestination")
            Dim pounds, ounces As Decimal
            Decimal.TryParse(Value(pkg, "Pounds"), NumberStyles.Number, Inv, pounds)
            Decimal.TryParse(Value(pkg, "Ounces"), NumberStyles.Number, Inv, ounces)
            Dim totalOunces As Decimal = pounds * 16D + ounces
            If totalOunces <= 0 Then Return PackageError(id, "-2147219498", "Please enter the package weight.")
            If Not IsZip(fromZip) OrElse Not IsZip(toZip) Then Return PackageError(id, "-2147219497", "Please enter a valid ZIP Code for the sender and the recipient.")

            Dim zone As Integer = 1
            ' Here the zone is the numeric gap between the two three-digit ZIP prefixes, one zone
            ' per hundred, capped at 8; for example, 100 and 945 give distance 845 and zone 8. The
            ' real service takes zones from its zone charts instead, so zones here will not match
            ' USPS for the same ZIPs.
            Dim distance As Integer = Math.Abs(CInt(fromZip.Substring(0, 3)) - CInt(toZip.Substring(0, 3)))
            If distance > 0 Then zone = 2 + Math.Min(6, distance \ 100)
            Dim lbs As Decimal = Math.Max(1D, Math.Ceiling(totalOunces / 16D))
            Dim ozCeil As Decimal = Math.Max(1D, Math.Ceiling(totalOunces))

            Dim mailService As String
            Dim classId As Integer
            Dim postage As Decimal
            Select Case service
                Case "FIRST CLASS"
                    classId = 0
                    Dim kind As String = Value(pkg, "FirstClassMailType").ToUpperInvariant()
                    Select Case kind
                        Case "LETTER"
                            If totalOunces > 3.5D Then Return PackageError(id, "-2147218046", "First-Class Mail letters cannot weigh more than 3.5 ounces.")
                            mailService = "First-Class Mail Letter"
                            postage = 0.55D + 0.2D * (ozCeil - 1D)
                        Case "FLAT"
                            If totalOunces > 13D Then Return PackageError(id, "-2147218046", "First-Class Mail cannot weigh more than 13 ounces.")
                            mailService = "First-Class Mail Large Envelope"
                            postage = 1.1D + 0.2D * (ozCeil - 1D)
                        Case Else
                            If totalOunces > 13D Then Return PackageError(id, "-2147218046", "First-Class Mail cannot weigh more than 13 ounces.")
                            mailService = "First-Class Mail Parcel"
                            postage = 2.5D + 0.18D * ozCeil + 0.05D * zone
                    End Select
                Case "PRIORITY", "PRIORITY COMMERCIAL"
                    classId = 1
                    mailService = "Priority Mail"
                    Select Case container
                        Case "FLAT RATE ENVELOPE" : postage = 5.95D : mailService &= " Flat Rate Envelope"
                        Case "SM FLAT RATE BOX" : postage = 5.8D : mailService &= " Small Flat Rate Box"
                        Case "MD FLAT RATE BOX", "FLAT RATE BOX" : postage = 11.35D : mailService &= " Medium Flat Rate Box"
                        Case "LG FLAT RATE BOX" : postage = 15.45D : mailService &= " Large Flat Rate Box"
                        ' The postage in every branch comes from fixed formulas of weight and
                        ' zone, not from the USPS price tables that the real RateV4 uses, so rates
                        ' differ from real ones.
                        Case Else : postage = 5D + lbs * (0.55D + 0.25D * zone)
                    End Select
                    If service = "PRIORITY COMMERCIAL" Then
                        postage = postage * 0.92D
                        mailService = mailService.Replace("Priority Mail", "Priority Mail Commercial")
                    End If
                Case "EXPRESS", "EXPRESS SH"
                    classId = 3
                    mailService = "Express Mail"
                    If container = "FLAT RATE ENVELOPE" Then
                        postage = 19.95D
                        mailService &= " Flat Rate Envelope"
                    Else
                        postage = 18D + lbs * (1.1D + 0.45D * zone)
                    End If
                    If service = "EXPRESS SH" Then
                        postage += 12.5D
                        mailService &= " Sunday/Holiday Delivery"
                    End If
                Case "MEDIA"
                    classId = 6
                    mailService = "Media Mail"
                    postage = 2.6D + 0.45D * (lbs - 1D)
                Case "LIBRARY"
                    classId = 7
                    mailService = "Library Mail"
                    postage = 2.45D + 0.4D * (lbs - 1D)
                Case "BPM"
                    classId = 5
                    mailService = "Bound Printed Matter"
                    postage = 2.3D + lbs * (0.1D + 0.05D * zone)
                Case "PARCEL"
                    classId = 4
                    mailService = "Parcel Post"
                    postage = 4.9D + lbs * (0.45D + 0.2D * zone)
                Case Else
                    Return PackageError(id, "-2147219490", "Invalid value for Service: " & service & ".")
            End Select

            Return "<Package ID=""" & id & """>" & _
                "<ZipOrigination>" & Esc(fromZip) & "</ZipOrigination>" & _
                "<ZipDestination>" & Esc(toZip) & "</ZipDestination>" & _
                "<Pounds>" & pounds.ToString(Inv) & "</Pounds>" & _
                "<Ounces>" & ounces.ToString(Inv) & "</Ounces>" & _
                "<Container>" & Esc(container) & "</Container>" & _
                "<Zone>" & zone & "</Zone>" & _
                "<Postage CLASSID=""" & classId & """><MailService>" & Esc(mailService) & "</MailService>" & _
                "<Rate>" & Math.Round(postage, 2).ToString("0.00", Inv) & "</Rate></Postage>" & _
                "</Package>"
        End Function

        Private Shared Function IsZip(ByVal s As String) As Boolean
            If s.Length < 5 Then Return False
            For i As Integer = 0 To 4
                If Not Char.IsDigit(s(i)) Then Return False
            Next
            Return True
        End Function

        Private Shared Function Value(ByVal parent As XmlElement, ByVal name As String) As String
            Dim node As XmlNode = parent.SelectSingleNode(name)
            If node Is Nothing Then Return ""
            Return node.InnerText.Trim()
        End Function

        Private Shared Function ErrorXml(ByVal number As String, ByVal description As String) As String
            Return "<Error><Number>" & number & "</Number><Source>RateV4</Source><Description>" & Esc(description) & "</Description></Error>"
        End Function

        Private Shared Function PackageError(ByVal id As String, ByVal number As String, ByVal description As String) As String
            Return "<Package ID=""" & id & """>" & ErrorXml(number, description) & "</Package>"
        End Function

        Private Shared Function Esc(ByVal s As String) As String
            Return System.Security.SecurityElement.Escape(s)
        End Function

    End Class

End Namespace
