' Requests a new FedEx meter number for the store, then saves it in the application settings.
' Page_Load checks two permissions and shows the current meter and account numbers on first load.
' It also pins the stored service URL to a fixed gateway address. On click, the page builds an XML
' subscription request from the form fields, posts it with SendRequest, and passes the reply to
' ParseFDXSubscriptionReply. That method writes the new meter number into the label and the
' settings, or shows the reply's errors through msg.
Imports System.Xml
Imports System.Net
Imports TorriTra.IXNOTRO.Core

Public Class FedExMeterNumber
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblCurrentMeterNumber As System.Web.UI.WebControls.Label
    Protected WithEvents AccountNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents ContactName As System.Web.UI.WebControls.TextBox
    Protected WithEvents CompanyName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Address As System.Web.UI.WebControls.TextBox
    Protected WithEvents CityName As System.Web.UI.WebControls.TextBox
    Protected WithEvents StateCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents PostalCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents CountryCode As System.Web.UI.WebControls.TextBox
    Protected WithEvents PhoneNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailAddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnGo As System.Web.UI.WebControls.Button

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page is checked against two permissions in turn: admin settings, then FedEx.
        SOLNOROStore.CheckThisPage(Security.RolePermission.PermAdminSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.PermFedex)

        If Page.IsPostBack = False Then
            lblCurrentMeterNumber.Text = WebAppSettings.FedExMeterNumber
            AccountNumber.Text = WebAppSettings.FedExAccountNumber
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' Any other saved service URL is overwritten on first load, so the URL that
            ' btnGo_Click later reads from settings is always this gateway.
            If WebAppSettings.FedExServiceURL <> "https://gateway.fedex.com/GatewayDC" Then
                WebAppSettings.FedExServiceURL = "https://gateway.fedex.com/GatewayDC"
            End If
        End If
    End Sub

    Sub btnGo_Click(sender As Object, e As System.EventArgs)
        'Prepare XML for post.
        WebAppSettings.FedExCustomerNumber = AccountNumber.Text

        Dim sURL As String = WebAppSettings.FedExServiceURL

        Dim sPostData As String = BuildFDXSubscriptionRequest()
        Trace.Write(sPostData)

        Dim Response As String = SendRequest(sURL, sPostData)
        Trace.Write(Response)

        ' The parser has already put the new number into lblCurrentMeterNumber, so the message
        ' shows the new value. On False, the parser has already shown the error.
        If ParseFDXSubscriptionReply(Response) = True Then
            msg.ShowOK("Got New Meter Number " & lblCurrentMeterNumber.Text & "!")
        End If
    End Sub


    ''' <summary>
    ''' Posts the UTF-8 bytes of the body and returns the whole response text. Any failure, such as
    ''' a bad URL, a timeout or an error status raised by GetResponse, is rethrown as an
    ''' ArgumentException that carries the original message and source.
    ''' </summary>
    Private Function SendRequest(ByVal sURL As String, ByVal sPostData As String) As String
        Dim returnString As String
        Try
            Dim bPostData() As Byte = System.Text.Encoding.UTF8.GetBytes(sPostData)

            'Open connection.
            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create(sURL)
            req.Method = "POST"
            ' ContentLength must be the byte count, not the character count: "é" is one character
            ' but two UTF-8 bytes.
            req.ContentLength = bPostData.Length
            req.ContentType = "application/x-www-form-urlencoded"
            ' The timeout is in milliseconds, so 100000 allows 100 seconds.
            req.Timeout = 100000
            'Send Request
            Dim PostStream As System.IO.Stream = req.GetRequestStream()
            Try
                PostStream.Write(bPostData, 0, bPostData.Length)
            Finally
                ' The request stream is closed before GetResponse so the upload is complete when
                ' the reply is requested.
                PostStream.Close()
            End Try
            'Get Response

            Dim res As System.Net.WebResponse = req.GetResponse()
            Try
                ' Passing True lets a byte order mark in the response override the UTF-8 default.
                Dim ReceiveStream As System.IO.StreamReader = New System.IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8, True)
                ' returnString starts as Nothing, which VB concatenation treats as an empty
                ' string, so the result is just the response body.
                returnString += ReceiveStream.ReadToEnd()
                ReceiveStream.Close()
            Finally
                res.Close()
            End Try
        Catch ex As Exception
            Throw New ArgumentException("Error SendRequest: " & ex.Message & " " & ex.Source)
        End Try
        Return returnString
    End Function
    ''' <summary>
    ''' The XML is written to a memory stream and read back as a string. The header holds only the
    ''' account number. CompanyName and E-MailAddress are written only when they are non-blank after
    ''' trimming. Every other field is written as typed, even when empty.
    ''' </summary>
    Private Function BuildFDXSubscriptionRequest() As String

        Dim stream As New System.IO.MemoryStream()
        Dim writer As New XmlTextWriter(stream, System.Text.Encoding.UTF8)
        writer.Formatting = Formatting.Indented
        writer.Indentation = 2
        'xml version="1.0" encoding="UTF-8"
        writer.WriteStartDocument()

        writer.WriteStartElement("FDXSubscriptionRequest")
        writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
        writer.WriteAttributeString("xsi:noNamespaceSchemaLocation", "FDXSubscriptionRequest.xsd")

        writer.WriteStartElement("RequestHeader")
        writer.WriteElementString("AccountNumber", AccountNumber.Text)
        writer.WriteEndElement()

        writer.WriteStartElement("Contact")
        writer.WriteElementString("PersonName", ContactName.Text)
        If CompanyName.Text.Trim.Length > 0 Then
            writer.WriteElementString("CompanyName", CompanyName.Text)
        End If
        Dim sTmpString As String

        ' Strips common separators so that, for example, "(555) 123-4567" is sent as "5551234567".
        ' Other characters pass through unchanged.
        sTmpString = PhoneNumber.Text
        'remove spaces
        sTmpString = sTmpString.Replace(" ", "")
        'remove dashes
        sTmpString = sTmpString.Replace("-", "")
        'remove parens
        sTmpString = sTmpString.Replace("(", "")
        sTmpString = sTmpString.Replace(")", "")
        'remove periods
        sTmpString = sTmpString.Replace(".", "")

        writer.WriteElementString("PhoneNumber", sTmpString)
        If EmailAddress.Text.Trim.Length > 0 Then
            writer.WriteElementString("E-MailAddress", EmailAddress.Text)
        End If
        writer.WriteEndElement()

        writer.WriteStartElement("Address")
        writer.WriteElementString("Line1", Address.Text)
        writer.WriteElementString("City", CityName.Text)
        writer.WriteElementString("StateOrProvinceCode", StateCode.Text)
        writer.WriteElementString("PostalCode", PostalCode.Text)
        writer.WriteElementString("CountryCode", CountryCode.Text)
        writer.WriteEndElement()

        ' Closes the root element. WriteEndDocument then closes anything still open.
        writer.WriteEndElement()
        writer.WriteEndDocument()
        ' Flush pushes the writer's buffered output into the memory stream before it is read.
        writer.Flush()
        ' The writer leaves the position at the end, so it is reset to 0 here. The StreamReader's
        ' default byte-order-mark detection consumes the UTF-8 preamble the writer emits.
        stream.Position = 0
        Dim strmread As New System.IO.StreamReader(stream)
        Return strmread.ReadToEnd
    End Function


    ''' <summary>
    ''' Returns True only when the root is FDXSubscriptionReply and no Error or SoftError child
    ''' appears. Children with other names are ignored. A reply that has no MeterNumber still
    ''' returns True, and the caller's message then shows the label's existing value.
    ''' </summary>
    Private Function ParseFDXSubscriptionReply(ByVal strReplyXML As String) As Boolean
        Dim RetVal As Boolean = True
        Try
            'define our XML doc
            Dim XMLDoc As New XmlDocument
            ' With no resolver, DTDs and external entities in the reply are not fetched.
            XMLDoc.XmlResolver = Nothing
            'go get the xml data
            XMLDoc.LoadXml(strReplyXML)
            'traverse a single XML node
            If XMLDoc.DocumentElement.Name = "FDXSubscriptionReply" Then

                Dim iLLoop As Integer = 0
                Dim nList As XmlNodeList
                Dim nTag As XmlNode
                Dim nCurrNode As XmlNode
                Dim sValue As String

                'Get entire document: Start from root
                nList = XMLDoc.GetElementsByTagName("FDXSubscriptionReply")

                'We only expect one Reply node. Get it...
                nTag = nList.Item(0)

                For iLLoop = 0 To nTag.ChildNodes.Count - 1
                    nCurrNode = nTag.ChildNodes.Item(iLLoop)
                    'Get tag name and assign value to approprite form control.
                    sValue = nCurrNode.Name
                    Select Case sValue
                        Case "MeterNumber"
                            'MeterNumber" says value exceeds pattern, when I store leading zeros, so strip them out here.
                            lblCurrentMeterNumber.Text = CStr(CInt(nCurrNode.InnerText))
                            ' Persists the new number so the next page load shows it.
                            WebAppSettings.FedExMeterNumber = lblCurrentMeterNumber.Text
                        Case "Error" 'ERROR
                            ' Every Error child is shown in turn. Once RetVal becomes False it
                            ' stays False.
                            ParseError(nCurrNode)
                            RetVal = False
                        Case "SoftError" 'ERROR
                            ParseSoftError(nCurrNode)
                            RetVal = False
                    End Select
                Next

            Else
                msg.ShowError("Could not parse Subscription Reply.  Doc element FDXSubscriptionReply not found.")
                RetVal = False
            End If

        Catch ex As Exception
            'error parsing
            Throw New ArgumentException("Error ParsingSubscription: " & ex.Message)
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' The first two child nodes are taken as the code and the description. If a child is missing,
    ''' the InnerText access fails inside the caller's Try.
    ''' </summary>
    Private Function ParseError(ByVal nTag As XmlNode) As Boolean
        msg.ShowError("ERROR CODE: " & nTag.ChildNodes(0).InnerText & " - " & nTag.ChildNodes(1).InnerText)
    End Function
    ''' <summary>
    ''' A soft error skips the first child and uses the second and third as the code and the
    ''' description.
    ''' </summary>
    Private Function ParseSoftError(ByVal nTag As XmlNode) As Boolean
        msg.ShowError("SOFT ERROR CODE: " & nTag.ChildNodes(1).InnerText & " - " & nTag.ChildNodes(2).InnerText)
    End Function
End Class
