' Shows a bug-report form and passes a submitted report to an external reporter service. On the
' first request, Page_Load sets the meta tags, stylesheet, title and themed submit image, then
' fills the bug-type list, the e-mail box and the location box. On postback, send_Click gathers
' browser details and calls ReportBug with the form values. It then hides the form panel and shows
' the done panel.
Imports System.Web.UI.WebControls
Imports TorriTra

Public Class bugReport
    Inherits BaseStorePage

    Protected WithEvents bugType As dropdownlist
    Protected WithEvents location As textbox
    Protected WithEvents description As textbox
    Protected WithEvents send As ImageButton
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents pnlForm As Panel
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents email As TextBox
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents pnlDone As Panel
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            'Load Meta Tags
            MetaKeywordsControl.Content = IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = IXNOTRO.Core.WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet

            Me.PageTitle = "Bug Report"

            'Set image buttons '
            Dim img As Image
            ' ImageButton derives from Image, so this cast always succeeds and exposes ImageUrl
            ' for the themed button.
            img = DirectCast(send, Image)
            '------------------------------------------------------
            'set to specific themed button image
            '-----------------------------------------------------
            img.ImageUrl = IXNOTRO.Core.ImageHelper.GetThemedButton("Submit.gif")


        End If

        ' Runs only on the first request, because Items.Clear and the text assignments would
        ' otherwise wipe out the user's choices that view state carries into the postback.
        If Not Page.IsPostBack Then
            PopulateBugTypes()
            PopulateEmail()
            PopulateLocation()
        End If
    End Sub

    Private Sub PopulateBugTypes()
        ' Clearing first means the list holds exactly these four entries even if this method runs
        ' again.
        bugType.Items.Clear()
        bugType.Items.Add("General Error")
        bugType.Items.Add("Graphics / Layout")
        bugType.Items.Add("Feature Request")
        bugType.Items.Add("Other")
    End Sub

    Private Sub PopulateEmail()
        If IXNOTRO.Core.SOLNOROStore.IsUserAuthenticated() Then
            ' The trimmed user name fills the e-mail box, and only for signed-in users; anonymous
            ' visitors get an empty box.
            email.Text = IXNOTRO.Core.SOLNOROStore.GetCurrentUser().UserName.Trim()
        End If
    End Sub

    Private Sub PopulateLocation()
        ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty string, so
        ' both a missing and an empty location parameter leave the box untouched.
        If Request.Params("location") <> Nothing Then
            location.Text = Request.Params("location")
        Else
        End If
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
    End Sub

    Private Sub send_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles send.Click
        'Capture the browser info
        Dim browserInfo As String = ""

        Try
            ' With no browser capabilities available, browserInfo stays an empty string and is
            ' still passed to the reporter.
            If Not Request.Browser Is Nothing Then
                browserInfo = Request.Browser.Browser
                browserInfo &= " " & Request.Browser.Version
                browserInfo &= " Platform=" & Request.Browser.Platform
                browserInfo &= " AOL=" & Request.Browser.AOL
                browserInfo &= " Cookies=" & Request.Browser.Cookies
                browserInfo &= " JavaScript=" & Request.Browser.JavaScript
                browserInfo &= " Type=" & Request.Browser.Type
            End If

            Dim reportService As New ZenleLia.GarbeTorBugReporter
            ' The free-text fields are HTML-encoded, while the bug type comes from the fixed list
            ' above. The first argument is the version of SOLNORO.dll.
            reportService.ReportBug(IXNOTRO.Core.DiagnosticServices.GetAssemblyVersionNumber("SOLNORO.dll"), _
                                    Web.HttpUtility.HtmlEncode(location.Text.Trim), _
                                    bugType.SelectedItem.Text, _
                                    Web.HttpUtility.HtmlEncode(description.Text.Trim), _
                                    Web.HttpUtility.HtmlEncode(email.Text.Trim), _
                                    BrowserInfo)
            reportService = Nothing
        Catch Ex As Exception
            ' A failure in the reporter or in building its arguments is only written to the trace,
            ' so the user is not shown an error.
            Trace.Warn(Ex.Message)
        End Try
        ' The panels switch after every click, whether or not the report call succeeded.
        pnlForm.Visible = False
        pnlDone.Visible = True
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region


End Class
