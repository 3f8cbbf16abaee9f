' Admin page that fetches a UPS license agreement, shows it, and collects contact details for
' registration. Page_Load runs the permission checks on every request. On the first request only,
' it prefills the form from the store's contact settings and puts the license text into
' lblLicense. btnAccept_Click later reads that label back to send the license text with the
' acceptance. When the license is accepted, it stores the license number, registers a username and
' password, and saves those credentials before redirecting.
Imports System.Web.UI.WebControls

Imports BVSoftware.UPS.OnlineTools
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.Security

Public Class configuration_shipping_UPS_License
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the HTML-formatted license text, and it is the only place that text is kept between
    ''' the first load and the accept postback.
    ''' </summary>
    Protected WithEvents lblLicense As System.Web.UI.WebControls.Label
    Protected WithEvents inName As System.Web.UI.WebControls.TextBox
    Protected WithEvents inCompany As System.Web.UI.WebControls.TextBox
    Protected WithEvents inURL As System.Web.UI.WebControls.TextBox
    Protected WithEvents inTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents inAddress1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents inAddress2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents inAddress3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents inCity As System.Web.UI.WebControls.TextBox
    Protected WithEvents inZip As System.Web.UI.WebControls.TextBox
    Protected WithEvents inPhone As System.Web.UI.WebControls.TextBox
    Protected WithEvents inEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents inUPSAccountNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents rbContactYes As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbContactNo As System.Web.UI.WebControls.RadioButton
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnAccept As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents inState As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents imgPrint As System.Web.UI.WebControls.Image
    ''' <summary>
    ''' Its Value decides whether state and postal code are sent with the registration, since they
    ''' are sent only for "US" and "CA".
    ''' </summary>
    Protected WithEvents inCountry As System.Web.UI.HtmlControls.HtmlSelect

    ''' <summary>
    ''' Both permission checks run before anything else, on postbacks as well as first loads.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.EditStoreSettings)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.UPSOnlineRegistration)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            Try
                ' The prefill and the license fetch sit in separate Try blocks, so a failure here
                ' is reported but the license is still requested.
                Dim oAddress As Contacts.Address = WebAppSettings.ContactAddress

                With oAddress
                    inAddress1.Text = .StreetLine1
                    inAddress2.Text = .StreetLine2
                    inCity.Text = .City
                    inState.SelectByValue(.StateCode)
                    inEmail.Text = WebAppSettings.ContactEmail
                    inPhone.Text = .PhoneNumber
                    inZip.Text = .PostalCode
                End With
                ' Binds the region list and appends the Canadian provinces.
                LoadStates()
                ' VB compares a string with Nothing as if it were an empty string, so a missing or
                ' empty "state" parameter skips SetState.
                If Request.Params("state") <> Nothing Then
                    SetState(Request.Params("state"))
                End If

            Catch exc As Exception
                msg.ShowException(exc)
            End Try

            Try
                ' Start by getting license
                Dim oReg As New Registration
                ' GetLicense reports success with its Boolean result; only then is License filled,
                ' otherwise ErrorMessage explains the failure.
                If oReg.GetLicense(WebAppSettings.ShippingUpsServer) Then
                    lblLicense.Text = Server.HtmlEncode(oReg.License)
                    ' HtmlEncode runs before the line breaks are inserted, so the added
                    ' "&nbsp;<br>" markup is not itself encoded. The label keeps this text across
                    ' the postback in view state, and btnAccept_Click reads it back from there.
                    lblLicense.Text = lblLicense.Text.Replace(ControlChars.Lf, "&nbsp;" & "<br>")
                Else
                    msg.ShowError("There was an error getting a license agreement: " & oReg.ErrorMessage)
                End If

                oReg = Nothing

            Catch exc As Exception
                msg.ShowException(exc)
                ' Adds a general note after the exception text that ShowException has already put
                ' into msg.
                msg.Message &= "There was an error loading a license agreement."
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Passing True ends the current response, so nothing after the redirect runs.
        Response.Redirect("configuration_Shipping_UPS.aspx", True)
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAccept.Click
        Trace.Write("Starting btnAccept_OnClick")
        ' Clears earlier messages so only this attempt's outcome is shown.
        msg.Clear()

        ' With neither radio button chosen, only a warning is shown and nothing is sent to the
        ' server.
        If Not rbContactYes.Checked And Not rbContactNo.Checked Then
            msg.ShowWarning("Please select yes or no as your answer to the contact me question at the bottom of this page.")
        Else

            Try
                Dim oRegistration As BVSoftware.UPS.OnlineTools.Registration = New BVSoftware.UPS.OnlineTools.Registration
                oRegistration.Address1 = inAddress1.Text.Trim
                ' The optional address lines are set only when they are not blank; otherwise the
                ' properties keep their defaults.
                If inAddress2.Text.Trim.Length > 0 Then
                    oRegistration.Address2 = inAddress2.Text.Trim
                End If
                If inAddress3.Text.Trim.Length > 0 Then
                    oRegistration.Address3 = inAddress3.Text.Trim
                End If
                oRegistration.City = inCity.Text.Trim
                oRegistration.Company = inCompany.Text.Trim
                oRegistration.Title = inTitle.Text.Trim
                oRegistration.Country = inCountry.Value
                oRegistration.Email = inEmail.Text.Trim
                oRegistration.Name = inName.Text.Trim
                oRegistration.URL = inURL.Text.Trim
                oRegistration.Phone = inPhone.Text.Trim
                ' State and zip are sent only for the United States or Canada, and other countries
                ' leave both unset.
                If inCountry.Value = "US" Or inCountry.Value = "CA" Then
                    oRegistration.State = inState.SelectedItem.Value
                End If
                If inCountry.Value = "US" Or inCountry.Value = "CA" Then
                    oRegistration.Zip = inZip.Text.Trim
                End If
                If rbContactYes.Checked Then
                    oRegistration.ContactMe = "yes"
                Else
                    oRegistration.ContactMe = "no"
                End If
                oRegistration.AccountNumber = inUPSAccountNumber.Text.Trim

                Dim sTemp As Object
                sTemp = lblLicense.Text
                ' This reverses the conversion made when the page loaded: each "&nbsp;<br>" goes
                ' back to a line feed, then the HTML encoding is undone, so the license text sent
                ' back matches the text the server returned. Both replacement strings must stay
                ' identical.
                sTemp = Server.HtmlDecode(sTemp.Replace("&nbsp;" & "<br>", ControlChars.Lf))
                ' CStr turns the late-bound Object result back into the String the License
                ' property takes.
                oRegistration.License = CStr(sTemp)

                ' The acceptance sends the license text rebuilt above. On failure both the
                ' server's message and its error code are shown.
                If oRegistration.AcceptLicense(WebAppSettings.ShippingUpsServer) Then
                    ' The license was accepted
                    '  - save the license number
                    '  - register a developer
                    WebAppSettings.ShippingUpsLicense = oRegistration.LicenseNumber
                    Me.Page.SmartNavigation = False
                    ' Base username. For example, a phone of "555-1234" gives "bvc20041234", while
                    ' a phone of three characters or fewer leaves "bvc2004".
                    Dim sSuggestedUsername As String = "bvc2004"
                    If inPhone.Text.Trim.Length > 3 Then
                        sSuggestedUsername &= inPhone.Text.Trim.Substring(inPhone.Text.Trim.Length - 4, 4)
                    End If
                    ' The password is generated once, cut to at most ten characters, and reused
                    ' for every registration attempt.
                    oRegistration.Password = TorriTra.Utilities.PasswordGenerator.GeneratePassword
                    If oRegistration.Password.Length > 10 Then oRegistration.Password = oRegistration.Password.Substring(0, 10)

                    Dim bSucceeded As Boolean = False
                    ' Upper limit on registration attempts.
                    Dim iMax As Integer = 10
                    Dim iCount As Integer = 0

                    'Register
                    Do
                        iCount += 1
                        ' iCount goes up before this test, so passes 1 to 10 run and the eleventh
                        ' exits. That allows at most ten attempts, each making up to two Register
                        ' calls.
                        If bSucceeded Or (iCount > iMax) Then Exit Do
                        oRegistration.Username = sSuggestedUsername
                        ' The first call only asks the server to suggest a username based on the
                        ' base name. The second call, below, registers with that suggestion.
                        oRegistration.RequestSuggestedUsername = True
                        If oRegistration.Register(WebAppSettings.ShippingUpsServer) Then
                            ' Submit a request to register this user
                            oRegistration.Username = oRegistration.SuggestedUsername
                            oRegistration.RequestSuggestedUsername = False
                            If oRegistration.Register(WebAppSettings.ShippingUpsServer) Then
                                ' Succeeded
                                WebAppSettings.ShippingUpsUsername = oRegistration.Username
                                WebAppSettings.ShippingUpsPassword = oRegistration.Password
                                bSucceeded = True
                                Exit Do
                            End If
                        End If
                        ' Each retry starts again from the same base username with the suggestion
                        ' flag reset.
                        oRegistration.RequestSuggestedUsername = False
                    Loop
                    ' Success leaves the page. Otherwise a generic error is shown after all
                    ' attempts.
                    If bSucceeded Then
                        Response.Redirect("Configuration_Shipping_UPS_Thanks.aspx")
                    Else
                        msg.ShowError("The registration process could not be completed at this time. Please try again later.")
                    End If
                Else
                    ' License was not accepted
                    msg.ShowError(oRegistration.ErrorMessage & "<br>ErrorCode:" & oRegistration.ErrorCode)
                End If

            Catch exc As Exception
                msg.ShowException(exc)
            End Try
        End If

        Trace.Write("Ending btnAccept_OnClick")
    End Sub
    ''' <summary>
    ''' Fills inState with US regions, then Canadian provinces, so a single list serves both
    ''' countries. Errors are shown in msg rather than raised.
    ''' </summary>
    Public Sub LoadStates()
        Trace.Write("Starting LoadStates")
        Try
            ' Regions for "en-US" are shown by Name and keyed by abbreviation, which is the value
            ' later sent as the registration state.
            inState.DataSource = ContentServices.Countries.GetRegionsForCountry("en-US")
            inState.DataTextField = "Name"
            inState.DataValueField = "abbreviation"
            inState.DataBind()

            'Add the Canadian provinces so that Canada is supported.
            Dim stateCanadaSPCAB As New ListItem
            stateCanadaSPCAB.Value = "AB"
            stateCanadaSPCAB.Text = "CANADA - Alberta"

            Dim stateCanadaSPCBC As New ListItem
            stateCanadaSPCBC.Value = "BC"
            stateCanadaSPCBC.Text = "CANADA - British Columbia"

            Dim stateCanadaSPCMB As New ListItem
            stateCanadaSPCMB.Value = "MB"
            stateCanadaSPCMB.Text = "CANADA - Manitoba"

            Dim stateCanadaSPCNB As New ListItem
            stateCanadaSPCNB.Value = "NB"
            stateCanadaSPCNB.Text = "CANADA - New Brunswick"

            Dim stateCanadaSPCNF As New ListItem
            stateCanadaSPCNF.Value = "NF"
            stateCanadaSPCNF.Text = "CANADA - Newfoundland"

            Dim stateCanadaSPCNT As New ListItem
            stateCanadaSPCNT.Value = "NT"
            stateCanadaSPCNT.Text = "CANADA - Northwest Territories"

            Dim stateCanadaSPCNS As New ListItem
            stateCanadaSPCNS.Value = "NS"
            stateCanadaSPCNS.Text = "CANADA - Nova Scotia"

            Dim stateCanadaSPCNU As New ListItem
            stateCanadaSPCNU.Value = "NU"
            stateCanadaSPCNU.Text = "CANADA - Nunavut"

            Dim stateCanadaSPCON As New ListItem
            stateCanadaSPCON.Value = "ON"
            stateCanadaSPCON.Text = "CANADA - Ontario"

            Dim stateCanadaSPCPI As New ListItem
            stateCanadaSPCPI.Value = "PI"
            stateCanadaSPCPI.Text = "CANADA - Prince Edward Island"

            Dim stateCanadaSPCPQ As New ListItem
            stateCanadaSPCPQ.Value = "PQ"
            stateCanadaSPCPQ.Text = "CANADA - Quebec"

            Dim stateCanadaSPCSK As New ListItem
            stateCanadaSPCSK.Value = "SK"
            stateCanadaSPCSK.Text = "CANADA - Saskatchewan"

            Dim stateCanadaSPCYT As New ListItem
            stateCanadaSPCYT.Value = "YT"
            stateCanadaSPCYT.Text = "CANADA - Yukon"

            inState.Items.Add(stateCanadaSPCAB)
            inState.Items.Add(stateCanadaSPCBC)
            inState.Items.Add(stateCanadaSPCMB)
            inState.Items.Add(stateCanadaSPCNB)
            inState.Items.Add(stateCanadaSPCNF)
            inState.Items.Add(stateCanadaSPCNT)
            inState.Items.Add(stateCanadaSPCNS)
            inState.Items.Add(stateCanadaSPCNU)
            inState.Items.Add(stateCanadaSPCON)
            inState.Items.Add(stateCanadaSPCPI)
            inState.Items.Add(stateCanadaSPCPQ)
            inState.Items.Add(stateCanadaSPCSK)
            inState.Items.Add(stateCanadaSPCYT)

            'Clean-up the created objects and remove their references
            stateCanadaSPCAB = Nothing
            stateCanadaSPCBC = Nothing
            stateCanadaSPCMB = Nothing
            stateCanadaSPCNB = Nothing
            stateCanadaSPCNF = Nothing
            stateCanadaSPCNT = Nothing
            stateCanadaSPCNS = Nothing
            stateCanadaSPCNU = Nothing
            stateCanadaSPCON = Nothing
            stateCanadaSPCPI = Nothing
            stateCanadaSPCPQ = Nothing
            stateCanadaSPCSK = Nothing
            stateCanadaSPCYT = Nothing

        Catch exc As Exception
            ' A failure part way through leaves whatever items were already bound or added.
            msg.ShowException(exc)
        End Try
        Trace.Write("Ending LoadStates")
    End Sub
    ''' <summary>
    ''' Binds every country by display name and code. There is no Try here, so a data error goes to
    ''' the caller.
    ''' </summary>
    Public Sub LoadCountries()
        Trace.Write("Starting LoadCountries")
        inCountry.DataSource = ContentServices.Countries.GetAllCountries
        inCountry.DataTextField = "DisplayName"
        inCountry.DataValueField = "Code"
        inCountry.DataBind()
        Trace.Write("Ending LoadCountries")
    End Sub

    ''' <summary>
    ''' FindByValue returns Nothing for an unknown code. Setting Selected then throws, and the catch
    ''' only writes a trace, so the selection is left unchanged. The new ListItem is replaced at
    ''' once and never used.
    ''' </summary>
    Public Sub SetCountry(ByVal sCode As String)
        Try
            Dim Li As New ListItem
            Li = inCountry.Items.FindByValue(sCode)
            Li.Selected = True
            Li = Nothing
        Catch ex As Exception
            Trace.Write("Couldn't Set Country: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works like SetCountry on inState. Page_Load uses it to apply the "state" request parameter.
    ''' </summary>
    Public Sub SetState(ByVal sCode As String)
        Try
            Dim Li As New ListItem
            Li = inState.Items.FindByValue(sCode)
            Li.Selected = True
            Li = Nothing
        Catch ex As Exception
            Trace.Write("Couldn't Set State: " & ex.Message)
        End Try
    End Sub
End Class
