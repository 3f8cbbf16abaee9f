' Shows shipment tracking for a number and a carrier type passed on the request. Page_Load reads
' Number and Type. Depending on the type it shows a no-information message, redirects to a
' configured carrier URL with the number appended, or calls GetUPSTrackingInfo. That method checks
' the configured credentials with UPSValid, builds an access document and a track document, and
' posts both in one body through readHtmlPage_POST. It then walks the XML reply to fill the
' ship-to, details and status labels, adding one activity table row per Activity element.
' HideUPSCredentials masks the password and license wherever text containing the access document
' is traced.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Net
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Derives from BaseStorePage. The labels and tables declared below are filled only on the first
''' load of the page; on postback nothing is looked up or rebuilt.
''' </summary>
Public Class track
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Wrapper around the UPS results. It is hidden at the start of every first load and made
    ''' visible only when the service returns status code 1, so a failed lookup shows only the
    ''' message control.
    ''' </summary>
    Protected WithEvents tblUPS As System.Web.UI.WebControls.Table

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Both meta tags take their content from the site-wide settings on the first load.
    ''' </summary>
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    ''' <summary>
    ''' Set to the HTML-encoded tracking number once UPSValid passes, before the request is sent.
    ''' </summary>
    Public lblUPSTrackingNumber As Label
    ''' <summary>
    ''' Receives status, date, time and location lines from only the first Activity read. Text is
    ''' appended with +=, one HTML line per value.
    ''' </summary>
    Public lblUPSStatus As Label
    Public lblUPSPackages As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Collects the service description, reference value, shipment ID, pickup date and scheduled
    ''' delivery lines from the Shipment element. Each is one HTML line, in the order the elements
    ''' appear in the reply.
    ''' </summary>
    Public lblUPSDetails As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the encoded ship-to address, one field per HTML line, in the order the fields appear
    ''' in the reply.
    ''' </summary>
    Public lblUPSShipTo As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Gets one row per Activity element with four cells: date, time, location and status.
    ''' </summary>
    Public tblUPSActivity As Table

    ''' <summary>
    ''' CSS class applied to every cell of every activity row.
    ''' </summary>
    Private sSmallTextClass = "BVSmallText"

    ''' <summary>
    ''' Its stylesheet URL comes from the personalization service on the first load.
    ''' </summary>
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    ''' <summary>
    ''' Shows the information and error messages the tracking lookup produces.
    ''' </summary>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    ''' <summary>
    ''' Holds two separate first-load blocks. The first sets the meta tags and stylesheet; the
    ''' second dispatches on Type. On postback the method does nothing, so tracking is looked up
    ''' once per arrival at the URL.
    ''' </summary>
    Public Sub Page_Load(Sender As System.Object, E As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet()
        End If
        ' tblUPS is hidden on every first load before any branch runs, so only the type 2 success
        ' path can reveal it.
        If Not Page.IsPostBack Then
            '-----------------------------------
            '-- setup
            '-----------------------------------
            tblUPS.Visible = False
            '-----------------------------------
            '-- local vars 
            '-----------------------------------
            Dim sNumber As String = ""
            Dim sTypeName As String = ""
            '-----------------------------------
            '-- get  querystring vars 
            '-----------------------------------
            If Request.Params("Number") <> Nothing Then
                sNumber = Request.Params("Number")
            End If
            If Request.Params("Type") <> Nothing Then
                sTypeName = Request.Params("Type")
            End If
            '-----------------------------------
            '-- get tracking numbers 
            '-----------------------------------
            If ((sNumber.Length > 0) And (sTypeName.Length > 0)) Then
                ' Type codes are compared as strings. "0" means no number, "1" and "3" redirect to
                ' a carrier page from settings, and "2" queries the service. Example:
                ' Number=ABC123&Type=3 redirects to ShipUrlFedEx followed by ABC123, with the
                ' number appended as is.
                Select Case sTypeName
                    Case "0"
                        ' no number
                        msg.ShowInformation("No Tracking Information is Available")
                    Case "1"
                        ' SmartNavigation is turned off before each redirect. Response.Redirect
                        ' with one argument ends the response, so nothing after it in this request
                        ' runs.
                        Page.SmartNavigation = False
                        Response.Redirect(WebAppSettings.ShipUrlUsps & sNumber)
                    Case "2"
                        ' Performs the service lookup. If the credentials are not configured,
                        ' GetUPSTrackingInfo falls back to a redirect to the carrier page as well.
                        GetUPSTrackingInfo(sNumber)
                    Case "3"
                        Page.SmartNavigation = False
                        Response.Redirect(WebAppSettings.ShipUrlFedEx & sNumber)
                    Case Else
                        ' no number
                        msg.ShowInformation("No Tracking Information is Available")
                End Select 'sTypeName 
            Else
                ' no number
                msg.ShowInformation("No Tracking Information is Available")
            End If 'sNumber.Length > 0 
        End If '!ispostback
    End Sub
    ''' <summary>
    ''' Fills the UPS labels and activity table from one tracking call. A parse failure reaches the
    ''' caller as an ArgumentException. A service-level failure ends in msg.ShowError. Labels are
    ''' appended with +=, so any text they already hold stays in front.
    ''' </summary>
    Private Sub GetUPSTrackingInfo(ByVal sNumber As String)
        If UPSValid() Then
            lblUPSTrackingNumber.Text = Server.HtmlEncode(sNumber)
            '-----------------------------------
            '-- setup access server 
            '-----------------------------------------
            Dim sUrl As String = ""
            ' The configured server value is joined with the literal Track, so the setting must
            ' already end with whatever separator the path needs; a value ending in / yields
            ' .../Track.
            sUrl = WebAppSettings.ShippingUpsServer
            sUrl += "Track"
            '-----------------------------------------
            '-- post the access request 
            '-----------------------------------------
            Dim sPostData As String = ""
            ' The body carries the access document first, then a line feed, then the track
            ' document. Each is a complete XML document with its own declaration, so the body as a
            ' whole is two documents back to back rather than one.
            sPostData = BuildUPSAccessKey() & vbLf
            sPostData = sPostData & BuildUPSTrackRequest(sNumber) 'sNumber 
            ' The combined body is traced only after the password and license values are masked.
            Trace.Write("Request XML", HideUPSCredentials(sPostData))
            '-----------------------------------------
            '-- ship response from initial rate 
            '--read the data 
            '-----------------------------------------
            Dim sResults As String = ""
            ' Blocks until the whole reply is read. Network and HTTP failures come back from
            ' readHtmlPage_POST as an ArgumentException and are not caught here, so the page ends
            ' in an error.
            sResults = readHtmlPage_POST(sUrl, sPostData)
            ' The reply is traced whole; it is not passed through HideUPSCredentials.
            Trace.Write(sResults)
            ' Holds the ResponseStatusCode text. It starts at -1, so a reply without that element
            ' counts as failure in the check after the Try. Only the exact string 1 counts as
            ' success.
            Dim Error_Input As String = "-1"
            ' Error_Code and Error_Description are filled from an Error element inside Response.
            ' When the reply has none, both stay empty for the final message.
            Dim Error_Code As String = "" 'low level derived from unheralded messages 
            Dim Error_Description As String = "" 'low level derived from unheralded messages 
            '-----------------------------------
            '-- Parse each data section
            '-- using DOM method
            '-----------------------------------
            '<TrackResponse>
            'Response
            ' TransactionReference
            ' Response Status
            ' ResponseStatusCode
            ' ResponseStatusDescription
            'TrackResult
            ' Shipper
            ' ShipTo
            ' Service
            '<ReferenceNumber>
            ' Code=00
            ' Value=CLIENTREF       
            ' Package
            '<Activity>                      <!-- repeating section -->
            ' <ActivityLocation>
            ' <Status>
            '<Date>                          <!-- yyyymmdd -->
            '<Time>
            '</TrackResult>
            '-----------------------------------
            '-- Parse each data section 
            '-- using DOM method 
            '<TrackResponse>
            'Response
            ' TransactionReference
            ' Response Status
            ' ResponseStatusCode
            ' ResponseStatusDescription
            'TrackResult
            ' Shipper
            ' ShipTo
            ' Service
            '<ReferenceNumber> 
            ' Code=00 
            ' Value=CLIENTREF        
            ' Package
            '<Activity>    <!-- repeating section --> 
            ' <ActivityLocation> 
            ' <Status> 
            '<Date>     <!-- yyyymmdd --> 
            '<Time> 
            '</TrackResult> 
            '-----------------------------------
            Dim bGotFirstActivity As Boolean = False
            Try
                Dim xmlRatesDom As New System.Xml.XmlDocument
                Dim xmlRatesFragment As System.Xml.XmlNodeList
                Dim xmlRatesNode As XmlNode
                '-----------------------------------
                '-- load the results HTML into the xml
                '-- document so we can oarse it
                '-----------------------------------
                xmlRatesDom.LoadXml(sResults)
                '-----------------------------------
                '-- parse out the xml results
                '-----------------------------------
                Dim i As Integer = 0, j As Integer = 0
                '-----------------------------------
                '-- check the top level documnt element
                '-- error we exit 
                '-----------------------------------
                If xmlRatesDom.DocumentElement.Name = "TrackResponse" Then
                    i = 0
                    ' GetElementsByTagName lists matches in document order, so after the root
                    ' check Item(0) is the root element itself.
                    xmlRatesFragment = xmlRatesDom.GetElementsByTagName("TrackResponse")
                    xmlRatesNode = xmlRatesFragment.Item(0)
                    '-----------------------------------
                    '-- parse out the main child nodes 
                    '-----------------------------------
                    For i = 0 To xmlRatesNode.ChildNodes.Count - 1
                        Dim iNode As XmlNode = xmlRatesNode.ChildNodes.Item(i)
                        Select Case iNode.Name
                            Case "Response"
                                'Response
                                ' TransactionReference
                                '  CustomerContext, Tracking Request
                                '  XpciVersion, 1.0001 
                                ' ResponseStatusCode
                                ' ResponseStatusDescription
                                '-----------------------------------
                                '--- loop through children and set values 
                                '-----------------------------------
                                For j = 0 To iNode.ChildNodes.Count - 1
                                    Dim jNode As XmlNode = iNode.ChildNodes(j) ' this is gettting the first child node
                                    Select Case jNode.Name
                                        Case "ResponseStatusCode"
                                            ' The status code is stored as text and is compared
                                            ' with "1" only after parsing ends.
                                            Error_Input = jNode.FirstChild.Value
                                        Case "ResponseStatusDescription"
                                            '-- nothing - we use errors 
                                        Case "Error"
                                            'Error
                                            ' ErrorCode, 109001       
                                            ' ErrorDescription, Vehicle Type or Service Not Supported                           
                                            ' ErrorSeverity, Transient 
                                            ' MinimumRetrySeconds, 7                                           
                                            '-----------------------------------
                                            '--- loop through children and set values 
                                            '-----------------------------------
                                            Dim k As Integer = 0
                                            ' With more than one Error element, or repeated
                                            ' ErrorCode or ErrorDescription children, the values
                                            ' read last are kept.
                                            For k = 0 To jNode.ChildNodes.Count - 1
                                                Dim kNode As XmlNode = jNode.ChildNodes(k)
                                                Select Case kNode.Name
                                                    Case "ErrorCode"
                                                        Error_Code = kNode.FirstChild.Value
                                                    Case "ErrorDescription"
                                                        Error_Description = kNode.FirstChild.Value
                                                    Case "ErrorSeverity"
                                                        '-- nothing - not really needed since we are using the error codes 
                                                End Select 'node 
                                            Next 'k 
                                    End Select 'node 
                                Next 'j        
                                '---------------------------------
                                '-- now that we are finished with the 
                                '-- response/error message, what are 
                                '-- the final rates 
                                '-----------------------------------
                            Case "Shipment"
                                'Shipment              
                                ' Shipper 
                                ' ShipTo
                                '  CompanyName
                                '  Address
                                '  AddressLine1
                                '  City
                                '  StateProvinceCode
                                '  PostalCode
                                '  CountryCode       
                                ' Service
                                '  Code, G 
                                '  Description, SGRND        
                                ' ReferenceNumber 
                                ' Code=.00  
                                ' Value=CLIENTREF        
                                ' ShipmentIdentificationNumber 
                                ' PickUpDate '-- format yyyymmdd  
                                ' ScheduledDeliveryDate '-- format yyyymmdd  
                                ' ScheduledDeliveryTime '-- format hhmmss  
                                'Package
                                '<Activity> repeating section 
                                ' <ActivityLocation>
                                '  <Address>
                                '   <AddressLine1>
                                '   <City>
                                '   <StateProvinceCode> 
                                '   <PostalCode>
                                '   <CountryCode> 
                                '  <Code, RS
                                '  <Description, VENDING 
                                '  <SignedForByName> 
                                ' <Status>
                                '  <StatusType>
                                '<Code, I>
                                '  <Description, In Transit>
                                ' <Code, 030> 
                                ' <Date, 20060710>,
                                '   DATE IS FORMATTED YYYYMMDD
                                ' <Time, 113324>,
                                '   TIME IS FORMATTED HHMMSS (24 HOUR)   
                                '-----------------------------------
                                '--- loop through children and set values 
                                '-----------------------------------
                                For j = 0 To iNode.ChildNodes.Count - 1
                                    Dim jNode As XmlNode = iNode.ChildNodes(j)
                                    Select Case jNode.Name
                                        Case "Shipper"
                                        Case "ShipTo"
                                            '-----------------------------------
                                            '--- loop through children and set values 
                                            '-----------------------------------
                                            Dim k As Integer = 0
                                            ' Only the Address child of ShipTo is read; other
                                            ' children such as CompanyName fall through.
                                            For k = 0 To jNode.ChildNodes.Count - 1
                                                Dim kNode As XmlNode = jNode.ChildNodes.Item(k)
                                                Select Case kNode.Name
                                                    Case "Address"
                                                        '-----------------------------------
                                                        '--- loop through children and set values 
                                                        '-----------------------------------
                                                        Dim l As Integer = 0
                                                        For l = 0 To kNode.ChildNodes.Count - 1
                                                            Dim lNode As XmlNode = kNode.ChildNodes.Item(l)
                                                            ' Each recognised address field becomes one encoded
                                                            ' line ending in <br>. AddressLine1, AddressLine2
                                                            ' and AddressLine3 share the same handling, and
                                                            ' absent fields leave no line.
                                                            Select Case lNode.Name
                                                                Case "AddressLine1"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "AddressLine2"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "AddressLine3"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "City"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "StateProvinceCode"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "PostalCode"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                                Case "CountryCode"
                                                                    lblUPSShipTo.Text += Server.HtmlEncode(lNode.FirstChild.Value) + "<br>"
                                                            End Select 'l value 
                                                        Next 'l 
                                                End Select 'k value 
                                            Next 'k 
                                        Case "ShipmentWeight"
                                        Case "Service"
                                            '-----------------------------------
                                            '--- loop through children and set values 
                                            '-----------------------------------
                                            Dim k As Integer = 0
                                            ' Only the Description child is shown; Code is
                                            ' ignored. Each Service element in the reply adds its
                                            ' own line.
                                            For k = 0 To jNode.ChildNodes.Count - 1
                                                Dim kNode As XmlNode = jNode.ChildNodes.Item(k)
                                                Select Case kNode.Name
                                                    Case "Description"
                                                        lblUPSDetails.Text += "Service: " + Server.HtmlEncode(kNode.FirstChild.Value) + "<br>"
                                                End Select 'k value 
                                            Next 'k 
                                        Case "ReferenceNumber"
                                            '-----------------------------------
                                            '--- loop through children and set values 
                                            '-----------------------------------
                                            Dim k As Integer = 0
                                            ' Only the Value child is shown. A Shipment with
                                            ' several ReferenceNumber elements produces one line
                                            ' for each.
                                            For k = 0 To jNode.ChildNodes.Count - 1
                                                Dim kNode As XmlNode = jNode.ChildNodes.Item(k)
                                                Select Case kNode.Name
                                                    Case "Value"
                                                        lblUPSDetails.Text += "Reference Number: " + Server.HtmlEncode(kNode.FirstChild.Value) + "<br>"
                                                End Select 'k value 
                                            Next 'k 
                                        Case "ShipmentIdentificationNumber"
                                            ' These dates and times are shown as received, encoded
                                            ' but not reformatted. This differs from the activity
                                            ' rows, which go through DateTime formatting.
                                            lblUPSDetails.Text += "Shipment ID Number: " + Server.HtmlEncode(jNode.FirstChild.Value) + "<br>"
                                        Case "PickUpDate"
                                            lblUPSDetails.Text += "Pickup Date: " + Server.HtmlEncode(jNode.FirstChild.Value) + "<br>"
                                        Case "ScheduledDeliveryDate"
                                            lblUPSDetails.Text += "Scheduled Delivery Date: " + Server.HtmlEncode(jNode.FirstChild.Value) + "<br>"
                                        Case "ScheduledDeliveryTime"
                                            lblUPSDetails.Text += "Scheduled Delivery Time: " + Server.HtmlEncode(jNode.FirstChild.Value) + "<br>"
                                        Case "Package"
                                            '-----------------------------------
                                            '--- loop through children and set values 
                                            '-----------------------------------
                                            Dim k As Integer = 0
                                            ' Every Activity in every Package becomes its own
                                            ' table row, in the order found. Other Package
                                            ' children are skipped.
                                            For k = 0 To jNode.ChildNodes.Count - 1
                                                Dim kNode As XmlNode = jNode.ChildNodes(k)
                                                Select Case kNode.Name
                                                    Case "Activity"
                                                        '-----------------------------------
                                                        '-- setup our table data 
                                                        '-----------------------------------
                                                        Dim rDate As String = ""
                                                        Dim rTime As String = ""
                                                        Dim rLocation As String = ""
                                                        Dim rStatus As String = ""
                                                        '-----------------------------------
                                                        '--- loop through children and set values 
                                                        '-----------------------------------
                                                        Dim l As Integer = 0
                                                        For l = 0 To kNode.ChildNodes.Count - 1
                                                            Dim lNode As XmlNode = kNode.ChildNodes.Item(l)
                                                            Select Case lNode.Name
                                                                Case "ActivityLocation"
                                                                    '-----------------------------------
                                                                    '--- loop through children and set values 
                                                                    '-----------------------------------
                                                                    Dim m As Integer = 0
                                                                    For m = 0 To lNode.ChildNodes.Count - 1
                                                                        Dim mNode As XmlNode = lNode.ChildNodes.Item(m)
                                                                        Select Case mNode.Name
                                                                            Case "Address"
                                                                                '-----------------------------------
                                                                                '--- loop through children and set values 
                                                                                '-----------------------------------
                                                                                Dim n As Integer = 0
                                                                                ' Only City, StateProvinceCode and CountryCode feed
                                                                                ' rLocation, each encoded and followed by a space.
                                                                                ' Address and PostalCode are matched and ignored.
                                                                                ' With city A, state B and country C, the text so
                                                                                ' far is "A B C ".
                                                                                For n = 0 To mNode.ChildNodes.Count - 1
                                                                                    Dim nNode As XmlNode = mNode.ChildNodes.Item(n)
                                                                                    Select Case nNode.Name
                                                                                        Case "Address"
                                                                                        Case "City"
                                                                                            rLocation = rLocation + Server.HtmlEncode(nNode.FirstChild.Value) + " "
                                                                                        Case "StateProvinceCode"
                                                                                            rLocation = rLocation + Server.HtmlEncode(nNode.FirstChild.Value) + " "
                                                                                        Case "PostalCode"
                                                                                        Case "CountryCode"
                                                                                            rLocation = rLocation + Server.HtmlEncode(nNode.FirstChild.Value) + " "
                                                                                    End Select 'n value 
                                                                                Next 'n 
                                                                            ' Code is skipped. Description and SignedForByName
                                                                            ' each start a new HTML line, so the example above
                                                                            ' with description D becomes "A B C <br>D". Values
                                                                            ' are encoded as they are added, which is why
                                                                            ' rLocation is later placed in its cell without
                                                                            ' encoding again.
                                                                            Case "Code"
                                                                            Case "Description"
                                                                                rLocation = rLocation + "<br>" + Server.HtmlEncode(mNode.FirstChild.Value)
                                                                            Case "SignedForByName"
                                                                                rLocation = rLocation + "<br>Signed For By: " + Server.HtmlEncode(mNode.FirstChild.Value)
                                                                        End Select 'm value 
                                                                    Next 'm 
                                                                Case "Status"
                                                                    '-----------------------------------
                                                                    '--- loop through children and set values 
                                                                    '-----------------------------------
                                                                    Dim m As Integer = 0
                                                                    ' Only the Description inside StatusType
                                                                    ' contributes, and StatusCode is ignored. If several
                                                                    ' descriptions appear they are joined with no
                                                                    ' separator. rStatus is kept raw here and encoded
                                                                    ' where it is displayed.
                                                                    For m = 0 To lNode.ChildNodes.Count - 1
                                                                        Dim mNode As XmlNode = lNode.ChildNodes.Item(m)
                                                                        Select Case mNode.Name
                                                                            Case "StatusType"
                                                                                '-----------------------------------
                                                                                '--- loop through children and set values 
                                                                                '-----------------------------------
                                                                                Dim n As Integer = 0
                                                                                For n = 0 To mNode.ChildNodes.Count - 1
                                                                                    Dim nNode As XmlNode = mNode.ChildNodes.Item(n)
                                                                                    Select Case nNode.Name
                                                                                        Case "Code"
                                                                                        Case "Description"
                                                                                            rStatus = rStatus + nNode.FirstChild.Value
                                                                                    End Select 'n value 
                                                                                Next 'n 
                                                                            Case "StatusCode"
                                                                        End Select 'm value 
                                                                    Next 'm 
                                                                Case "Date"
                                                                    ' A later Date or Time element in the same Activity
                                                                    ' replaces an earlier one, because these are plain
                                                                    ' assignments.
                                                                    rDate = lNode.FirstChild.Value
                                                                Case "Time"
                                                                    rTime = lNode.FirstChild.Value
                                                            End Select 'l value 
                                                        Next 'l 
                                                        '-----------------------------------
                                                        '-- format date 
                                                        '-----------------------------------
                                                        If ((rDate.Length > 7) And (rTime.Length > 5)) Then
                                                            ' Characters 0 to 3 give the year, 4 and 5 the
                                                            ' month, and 6 and 7 the day. The time 113324 splits
                                                            ' into 11, 33 and 24.
                                                            Dim nYear As String = ((rDate.Substring(0, 4)))
                                                            Dim nMonth As String = (rDate.Substring(4, 2))
                                                            Dim nDay As String = (rDate.Substring(6, 2))
                                                            Dim nHour As String = (rTime.Substring(0, 2))
                                                            Dim nMinute As String = (rTime.Substring(2, 2))
                                                            Dim nSecond As String = (rTime.Substring(4, 2))
                                                            ' Convert.ToInt32 throws on non-digit text, and the
                                                            ' DateTime constructor throws on out-of-range parts
                                                            ' such as a month of 13. Either error escapes to the
                                                            ' outer Catch and ends the whole parse. No time zone
                                                            ' conversion is applied to the value.
                                                            Dim utcDate As DateTime = New DateTime(Convert.ToInt32(nYear), Convert.ToInt32(nMonth), Convert.ToInt32(nDay), Convert.ToInt32(nHour), Convert.ToInt32(nMinute), Convert.ToInt32(nSecond))
                                                            ' T is the long time pattern and d the short date
                                                            ' pattern of the current thread culture. So 11:33:24
                                                            ' shows as 11:33:24 AM under en-US, with the date in
                                                            ' that culture's short form.
                                                            rTime = String.Format("{0:T}", utcDate)
                                                            rDate = String.Format("{0:d}", utcDate)
                                                        End If
                                                        '-----------------------------------
                                                        '-- write our table row 
                                                        '-----------------------------------
                                                        Dim myTableRow As New TableRow()
                                                        Dim c1 As New TableCell()
                                                        Dim c2 As New TableCell()
                                                        Dim c3 As New TableCell()
                                                        Dim c4 As New TableCell()
                                                        '-----------------------------------
                                                        '-- setup our css classes 
                                                        '-----------------------------------
                                                        c1.CssClass = sSmallTextClass
                                                        c2.CssClass = sSmallTextClass
                                                        c3.CssClass = sSmallTextClass
                                                        c4.CssClass = sSmallTextClass
                                                        c1.VerticalAlign = VerticalAlign.Top
                                                        c2.VerticalAlign = VerticalAlign.Top
                                                        c3.VerticalAlign = VerticalAlign.Top
                                                        c4.VerticalAlign = VerticalAlign.Top
                                                        '-----------------------------------
                                                        '-- setup our row cell data 
                                                        '-----------------------------------
                                                        c1.Text = Server.HtmlEncode(rDate)
                                                        c2.Text = Server.HtmlEncode(rTime)
                                                        c3.Text = rLocation
                                                        c4.Text = Server.HtmlEncode(rStatus)
                                                        '-----------------------------------
                                                        '-- add the cells 
                                                        '-----------------------------------
                                                        myTableRow.Cells.Add(c1)
                                                        myTableRow.Cells.Add(c2)
                                                        myTableRow.Cells.Add(c3)
                                                        myTableRow.Cells.Add(c4)
                                                        '-----------------------------------
                                                        '-- out to the table 
                                                        '-----------------------------------
                                                        tblUPSActivity.Rows.Add(myTableRow)
                                                        '-----------------------------------
                                                        '-- destroy objects 
                                                        '-----------------------------------
                                                        c1 = Nothing
                                                        c2 = Nothing
                                                        c3 = Nothing
                                                        c4 = Nothing
                                                        myTableRow = Nothing
                                                        '-----------------------------------
                                                        '-- display the last known status number (first row)
                                                        '-----------------------------------
                                                        If bGotFirstActivity = False Then
                                                            bGotFirstActivity = True
                                                            lblUPSStatus.Text += "Status: " + Server.HtmlEncode(rStatus) + "<br>"
                                                            lblUPSStatus.Text += "Date: " + Server.HtmlEncode(rDate) + "<br>"
                                                            lblUPSStatus.Text += "Time: " + Server.HtmlEncode(rTime) + "<br>"
                                                            lblUPSStatus.Text += "Location: " + rLocation + "<br>"
                                                        End If 'show status 
                                                End Select 'k value 
                                            Next 'k 
                                    End Select 'j value  
                                Next 'j 
                        End Select 'i value 
                    Next 'i
                Else
                    '<!-- Error -->
                    '<Error> - ErrorCode        
                    ' - ErrorDescription  
                    msg.ShowError("Couldn't find valid XML response from server.")
                End If
            Catch ex As Exception
                ' The original exception is replaced by an ArgumentException that keeps its
                ' message. Nothing in the page catches it, so the request ends with an error
                ' rather than a message.
                Trace.Write("Error Reading Response: " & ex.Message & " " & ex.Source)
                Throw New System.ArgumentException("Error Reading Response: " & ex.Message)
            End Try
            '-----------------------------------
            '-- based on error information, what next
            '-----------------------------------
            If Error_Input = "1" Then
                Trace.Write("UPSErrors", Error_Description)
                tblUPS.Visible = True
            Else
                msg.ShowError(Error_Description & " " & Error_Code)
            End If
        Else
            ' Without complete credentials, the user is sent to the configured carrier page with
            ' the number appended, just like types 1 and 3.
            Page.SmartNavigation = False
            Response.Redirect(WebAppSettings.ShipUrlUps & sNumber)
        End If 'UPSValid 
    End Sub
#Region " Protected Functions "
    ''' <summary>
    ''' Builds the access document from the three configured credential settings. XmlTextWriter
    ''' escapes special characters in the values, so a password containing &lt; or &amp; is sent as
    ''' an entity. This is the only part of the body holding credentials, which is why its trace
    ''' goes through HideUPSCredentials.
    ''' </summary>
    Private Function BuildUPSAccessKey() As String
        Dim sReturn As String = ""
        '-----------------------------------
        '-- create the writer
        '-----------------------------------
        Dim sStringWriter As New StringWriter()
        Dim writer As New XmlTextWriter(sStringWriter)
        ' Output is indented with three spaces per level, which also keeps the traced text
        ' readable.
        writer.Formatting = Formatting.Indented
        writer.Indentation = 3
        '-----------------------------------
        '-- build the xml document 
        '-- <?xml version="1.0"?> 
        ' <AccessRequest xml:lang="en-US"> 
        '  <AccessLicenseNumber>LICENSE</AccessLicenseNumber> 
        '  <UserId>USERNAME</UserId> 
        '  <Password>PASSWORD</Password> 
        ' </AccessRequest> 
        '-----------------------------------
        writer.WriteStartDocument()
        writer.WriteStartElement("AccessRequest") ' open 
        'Writes the given start tag.
        writer.WriteElementString("AccessLicenseNumber", WebAppSettings.ShippingUpsLicense)
        writer.WriteElementString("UserId", WebAppSettings.ShippingUpsUsername)
        writer.WriteElementString("Password", WebAppSettings.ShippingUpsPassword)
        writer.WriteEndElement()
        writer.WriteEndDocument()
        ' The writer is flushed and closed before the text is read. The StringWriter's builder
        ' still holds the text after Close.
        writer.Flush()
        writer.Close()
        '-----------------------------------
        '-- build the string for return 
        '-----------------------------------
        sReturn = sStringWriter.GetStringBuilder().ToString()
        writer = Nothing
        Trace.Write("AccessRequest=" & HideUPSCredentials(sReturn))
        Return sReturn
    End Function
    ''' <summary>
    ''' Builds the track document for one number. CustomerContext, XpciVersion, RequestAction and
    ''' RequestOption are fixed values; only the tracking number varies, and the writer escapes any
    ''' markup characters in it.
    ''' </summary>
    Private Function BuildUPSTrackRequest(ByVal sNumber As String) As String
        Dim sReturn As String = ""
        '-----------------------------------
        '-- create the writer 		
        '-----------------------------------
        Dim swRatesXml As New System.IO.StringWriter()
        Dim writer As New XmlTextWriter(swRatesXml)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 3
        '-----------------------------------
        '-- build the xml document 
        ' <?xml version="1.0"?>
        ' <TrackRequest>
        '  <Request>
        '   <TransactionReference>
        '    <CustomerContext>Tracking Request</CustomerContext>
        '    <XpciVersion>1.0001</XpciVersion>
        '   </TransactionReference>
        '   <RequestAction>Track</RequestAction>
        '   <RequestOption>activity</RequestOption>
        '  </Request>
        '  <TrackingNumber>TRACKINGNUMBER</TrackingNumber>
        ' </TrackRequest> 
        '-----------------------------------
        writer.WriteStartDocument()
        writer.WriteStartElement("TrackRequest") ' open 
        writer.WriteStartElement("Request") ' open 
        writer.WriteStartElement("TransactionReference") ' open
        writer.WriteElementString("CustomerContext", "Tracking Request")
        writer.WriteElementString("XpciVersion", "1.0001")
        ' Each WriteEndElement closes the most recently opened element. This one closes
        ' TransactionReference and the next closes Request, so TrackingNumber sits directly under
        ' TrackRequest.
        writer.WriteEndElement()
        writer.WriteElementString("RequestAction", "Track") 'track
        writer.WriteElementString("RequestOption", "activity") 'activity
        writer.WriteEndElement() ' close 
        writer.WriteElementString("TrackingNumber", sNumber)

        writer.WriteEndElement() ' close 
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()
        '-----------------------------------
        '-- build the string for return
        '-----------------------------------
        sReturn = swRatesXml.GetStringBuilder().ToString()
        ' This document holds no credentials, so it is traced without masking.
        Trace.Write("UPSTrackRequest", sReturn)
        Return sReturn
    End Function
    ''' <summary>
    ''' Posts the given text to the URL and returns the whole reply body as a string. Each stage
    ''' (encoding, request setup, sending, reading) has its own Try that rethrows as
    ''' ArgumentException with a stage-specific prefix, so the message shows where it failed. The
    ''' function name doubles as the result variable, starting empty and then receiving the body.
    ''' </summary>
    Private Function readHtmlPage_POST(ByVal sURL As String, ByVal sPostData As String) As String
        readHtmlPage_POST = ""
        Dim data() As Byte
        Try
            '-----------------------------------
            '-- create byte date from user passed data 
            '-----------------------------------
            data = System.Text.Encoding.Default.GetBytes(sPostData)
        Catch ex As Exception
            Throw New System.ArgumentException("Setup Bytes Exception: " & ex.Message)
        End Try
        '--------------------------
        '--setup the httpWebRequest 
        '--------------------------
        Dim loHttp As HttpWebRequest
        Dim loWebResponse As HttpWebResponse
        Dim loResponseStream As StreamReader
        '-----------------------------------
        '-- create the request 
        '-----------------------------------
        Try
            ' Create returns a WebRequest. Assigning it to HttpWebRequest works for http and https
            ' URLs; any other scheme fails the conversion inside this Try.
            loHttp = System.Net.HttpWebRequest.Create(sURL)
            loHttp.Method = "POST"
            ' ContentLength must be set before GetRequestStream and must equal the number of bytes
            ' written below. That is why it comes from the encoded array rather than from the
            ' string length.
            loHttp.ContentLength = data.Length
            Trace.Write("Content Length", loHttp.ContentLength)
            loHttp.ContentType = "application/x-www-form-urlencoded"
            Trace.Write("sPostData", HideUPSCredentials(sPostData))
        Catch ex As Exception
            Trace.Write("URL=" & sURL)
            Trace.Write("PostData=" & HideUPSCredentials(sPostData))
            Trace.Write("Error: " & ex.Message)
            Throw New System.ArgumentException("Error Creating Web Request: " & ex.Message)
        End Try
        '-----------------------------------
        '-- post the data 
        '-----------------------------------
        Try
            '-----------------------------------
            '-- open a request stream 
            '-----------------------------------
            Dim loPostStream As Stream = loHttp.GetRequestStream()
            '-----------------------------------
            '-- Send the data. 
            '-----------------------------------
            loPostStream.Write(data, 0, data.Length)
            ' Closing the request stream completes the upload. GetResponse below then waits for
            ' the reply.
            loPostStream.Close()
        Catch ex As Exception
            ' Abort cancels the pending request before the error is rethrown.
            loHttp.Abort()
            Throw New System.ArgumentException("Error Posting Data: " & ex.Message & " " & ex.Source & " " & ex.StackTrace)
        Finally
        End Try
        '-----------------------------------
        '-- read the results 
        '-----------------------------------
        Try
            ' GetResponse throws a WebException for error status codes. The Catch closes the
            ' response attached to that exception, if there is one, before rethrowing.
            loWebResponse = CType(loHttp.GetResponse(), HttpWebResponse)
            ' The True argument turns on byte order mark detection, which overrides
            ' Encoding.Default when the body starts with a mark.
            loResponseStream = New StreamReader(loWebResponse.GetResponseStream, System.Text.Encoding.Default, True)
            '-----------------------------------
            '-- return the complete http response 
            '-----------------------------------
            readHtmlPage_POST += loResponseStream.ReadToEnd()
            loResponseStream.Close()
        Catch ex As Exception
            If TypeOf ex Is WebException AndAlso Not CType(ex, WebException).Response Is Nothing Then CType(ex, WebException).Response.Close()
            Throw New System.ArgumentException("Stream Reader Error: " & ex.Message & " " & ex.Source)
        Finally
            ' The Finally closes the reader and the response on both the success and failure
            ' paths. Closing the reader again after the earlier Close has no further effect.
            If Not loResponseStream Is Nothing Then loResponseStream.Close()
            If Not loWebResponse Is Nothing Then loWebResponse.Close()
        End Try
        '-----------------------------------
        '-- return our value 
        '-----------------------------------
        Trace.Write("Results From HTML Read", readHtmlPage_POST)
        Return readHtmlPage_POST
    End Function
    ''' <summary>
    ''' Returns True only when the username, password and license settings each have at least one
    ''' character. Any empty value makes GetUPSTrackingInfo redirect to the carrier's page instead
    ''' of calling the service.
    ''' </summary>
    Private Function UPSValid() As Boolean
        UPSValid = False
        Dim sUsername As String = ""
        Dim sPassword As String = ""
        Dim sLicense As String = ""
        sUsername = WebAppSettings.ShippingUpsUsername
        sPassword = WebAppSettings.ShippingUpsPassword
        sLicense = WebAppSettings.ShippingUpsLicense
        If ((sUsername.Length > 0) And (sPassword.Length > 0) And (sLicense.Length > 0)) Then
            UPSValid = True
        End If
    End Function
    ''' <summary>
    ''' Replaces the content of every Password and AccessLicenseNumber element with eight asterisks
    ''' and leaves UserId and all other text as is. Example: &lt;Password&gt;x&lt;/Password&gt;
    ''' becomes &lt;Password&gt;********&lt;/Password&gt;. A Nothing input comes back as Nothing.
    ''' </summary>
    Private Function HideUPSCredentials(ByVal sText As String) As String
        '-----------------------------------
        '-- keep the password and license out of the trace output 
        '-----------------------------------
        If sText Is Nothing Then
            Return sText
        End If
        ' The lazy .*? stops at the first matching close tag, and the backreference \1 requires
        ' the close tag to match the open one. Singleline lets the dot cross line breaks, so a
        ' value spread over indented lines is still masked. An open tag that carries attributes
        ' does not match.
        Return System.Text.RegularExpressions.Regex.Replace(sText, "<(Password|AccessLicenseNumber)>.*?</\1>", "<$1>********</$1>", System.Text.RegularExpressions.RegexOptions.Singleline)
    End Function

#End Region

End Class
