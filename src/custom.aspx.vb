Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Shopper page that shows one custom content page chosen by the "id" request value.
''' </summary>
Public Class custom
    Inherits BaseStorePage


#Region " Web Form Designer Generated Code "

    '[ This call is required by the Web Form Designer, do not use the code editor to change it. ]
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '[ CODEGEN: This method call is required by the Web Form Designer, do not modify using the code editor. ]
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents lblName As System.Web.UI.WebControls.Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        'attempt to move meta content to master page
        If Me.Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
        End If

        If Me.Page.IsPostBack = False Then
            LoadPage()
        End If
    End Sub

    Public Sub LoadPage()
        Try
            Dim idstr As String
            idstr = ""

            ' Request.Params also searches form, cookie and server values. In VB, comparing a
            ' string with Nothing treats it as empty, so a missing or empty id leaves idstr empty.
            If (Request.Params("id") <> Nothing) Then
                idstr = Request.Params("id")
            End If

            ' With no id, the shopper goes to the application root, the store home page.
            If idstr.Length > 0 Then
                Dim c As New CustomPage
                ' An id that is not a number throws here, and msg shows the error instead of a
                ' redirect.
                If c.Load(Convert.ToInt32(idstr)) Then
                    ' The page name serves as window title, heading and breadcrumb text.
                    Me.PageTitle = c.Name
                    Me.lblName.Text = c.Name
                    Me.lblTrailThisPage.Text = c.Name
                    ' A Label does not encode its text, so the stored content renders as HTML.
                    Me.lblContent.Text = c.Content
                Else
                    Me.Page.SmartNavigation = False
                    ' An id with no matching page also returns the shopper to the home page.
                    Response.Redirect(Request.ApplicationPath)
                End If
                c = Nothing
            Else
                Me.Page.SmartNavigation = False
                Response.Redirect(Request.ApplicationPath)
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub

    Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblTrailThisPage As System.Web.UI.WebControls.Label
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblContent As System.Web.UI.WebControls.Label
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

End Class
