' Part of the stand-in for UPS's online tools (BVSoftware.UPS.OnlineTools); see Registration.vb.
Imports System.Globalization

Namespace BVSoftware.UPS.OnlineTools

    ''' <summary>
    ''' A request for UPS's rate for one package. The stand-in works the rate out from the inputs
    ''' instead of asking UPS: a zone from the two postal codes (within the US from the distance
    ''' between the first three digits of the ZIP codes, 2 to 8; between countries 9), the billed
    ''' weight (the weight in pounds rounded up, at least 1; a UPS Letter bills as 1), the service,
    ''' the pickup type and the residential flag.
    ''' </summary>
    Public Class RateRequest

        Public Property AccessLicenseNumber As String = ""
        Public Property Username As String = ""
        Public Property Password As String = ""
        ''' <summary>UPS's service code, e.g. "03" for Ground or "01" for Next Day Air.</summary>
        Public Property ServiceCode As String = ""
        ''' <summary>UPS's pickup code (1 daily pickup, 3 customer counter, ...).</summary>
        Public Property PickupType As Integer = 1
        Public Property Packaging As PackagingType = PackagingType.CustomerSupplied
        Public Property Residential As Boolean = False
        Public Property ShipperPostalCode As String = ""
        Public Property ShipperCountryCode As String = "US"
        Public Property ShipToPostalCode As String = ""
        Public Property ShipToCountryCode As String = "US"
        ''' <summary>Weight in pounds.</summary>
        Public Property Weight As Decimal = 0D

        Private _Rate As Decimal = 0D
        Private _ErrorMessage As String = ""
        Private _ErrorCode As String = ""

        ''' <summary>The total charge in US dollars, after a GetRate that returned True.</summary>
        Public ReadOnly Property Rate() As Decimal
            Get
                Return _Rate
            End Get
        End Property

        Public ReadOnly Property ErrorMessage() As String
            Get
                Return _ErrorMessage
            End Get
        End Property

        Public ReadOnly Property ErrorCode() As String
            Get
                Return _ErrorCode
            End Get
        End Property

        ''' <summary>
        ''' Works out the rate into Rate and returns True; returns False with ErrorMessage and
        ''' ErrorCode for an unknown service, a weight that is not positive or a US ZIP code that
        ''' does not start with three digits.
        ''' </summary>
        Public Function GetRate(ByVal server As String) As Boolean
            _Rate = 0D
            _ErrorMessage = ""
            _ErrorCode = ""

            Dim factor As Decimal
            Select Case ServiceCode
                Case "03" : factor = 1D         ' Ground
                Case "11" : factor = 1.5D       ' Standard
                Case "12" : factor = 1.6D       ' 3 Day Select
                Case "02" : factor = 2.2D       ' 2nd Day Air
                Case "59" : factor = 2.5D       ' 2nd Day Air A.M.
                Case "13" : factor = 3D         ' Next Day Air Saver
                Case "01" : factor = 3.4D       ' Next Day Air
                Case "14" : factor = 4.4D       ' Next Day Air Early A.M.
                Case "08" : factor = 3.2D       ' Worldwide Expedited
                Case "65" : factor = 3.6D       ' Saver
                Case "07" : factor = 4D         ' Worldwide Express
                Case "54" : factor = 5D         ' Worldwide Express Plus
                Case Else
                    Return Fail("111100", "The requested service is unavailable between the selected locations: " & ServiceCode)
            End Select

            If Weight <= 0D Then Return Fail("111050", "The package weight must be greater than zero.")

            Dim zone As Integer
            Dim fromCountry As String = IIf(ShipperCountryCode = "", "US", ShipperCountryCode)
            Dim toCountry As String = IIf(ShipToCountryCode = "", "US", ShipToCountryCode)
            If fromCountry <> "US" OrElse toCountry <> "US" Then
                zone = 9
            Else
                Dim a, b As Integer
                If Not ZipPrefix(ShipperPostalCode, a) OrElse Not ZipPrefix(ShipToPostalCode, b) Then
                    Return Fail("111210", "The postal code is invalid for the country.")
                End If
                zone = 2 + Math.Min(6, Math.Abs(a - b) \ 100)
            End If

            Dim billed As Decimal = Math.Max(1D, Math.Ceiling(Weight))
            If Packaging = PackagingType.UPSLetter Then billed = 1D

            Dim charge As Decimal = (6.5D + 0.45D * zone + billed * (0.4D + 0.12D * zone)) * factor
            If Residential Then charge += 2.95D
            Select Case PickupType
                Case 3, 19, 20 : charge -= 0.5D            ' brought to UPS
                Case 6, 7 : charge += 3.5D                 ' collected on request
                Case 11 : charge = charge * 1.1D           ' retail rates
            End Select
            _Rate = Math.Round(charge, 2)
            Return True
        End Function

        Private Shared Function ZipPrefix(ByVal zip As String, ByRef prefix As Integer) As Boolean
            If zip Is Nothing OrElse zip.Length < 3 Then Return False
            Return Integer.TryParse(zip.Substring(0, 3), NumberStyles.None, CultureInfo.InvariantCulture, prefix)
        End Function

        Private Function Fail(ByVal code As String, ByVal message As String) As Boolean
            _ErrorCode = code
            _ErrorMessage = message
            Return False
        End Function

    End Class

End Namespace
