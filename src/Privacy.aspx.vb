' Builds the store's privacy policy page. On the first request, Page_Load fills the meta tags, the
' personalized stylesheet and the title from site settings and terms, then LoadPolicies binds the
' privacy-type policies to dgPolicy. Postbacks rebind nothing here.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content

Public Class privacy
    Inherits BaseStorePage
    Protected WithEvents dgPolicy As DataGrid
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents TitleLabel As Label
    Protected WithEvents TrailHomeLink As HyperLink
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet()
            ' One "PrivacyPolicy" term serves as both the visible heading and the page title, so
            ' changing the term changes both.
            TitleLabel.Text = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("PrivacyPolicy")
            Me.PageTitle = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("PrivacyPolicy")
        End If
        ' Policies are fetched only on the first request; a postback does not requery them.
        If Not Page.IsPostBack Then
            LoadPolicies()
        End If
    End Sub

    Sub LoadPolicies()
        ' Any exception from fetching or binding is caught and shown in msg, so a failed lookup
        ' does not stop the page from rendering.
        Try
            Me.dgPolicy.DataSource = ContentServices.Policies.GetByType(PolicyTypes.PrivacyPolicy)
            Me.dgPolicy.DataBind()

        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub
End Class
