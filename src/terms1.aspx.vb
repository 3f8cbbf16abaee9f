' Builds the store's terms and conditions page. On the first request it fills the meta keyword and
' description tags, the personalized stylesheet, the page title and the heading, then binds the
' policy grid to the terms-and-conditions policies. Postbacks skip all of this setup.
Imports Microsoft.VisualBasic
Imports TorriTra.IXNOTRO.Core

Partial Public Class terms1
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents dgPolicy As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents TitleLabel As Label
    Protected WithEvents TrailHomeLink As HyperLink


    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

    Public Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load

        ' All setup happens only on the initial GET, so a postback does not reload the policies or
        ' reset the tags.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet()
            PageTitle = "Terms and Conditions"
            ' The visible heading comes from the site term lookup, while PageTitle uses a fixed
            ' string.
            TitleLabel.Text = Content.SiteTerms.GetTerm("TermsAndConditions")
            LoadPolicies()
        End If

    End Sub

    Sub LoadPolicies()
        Try
            dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.TermsAndConditions)
            dgPolicy.DataBind()
        Catch ex As Exception
            ' Any failure while fetching or binding the policies is shown through the page message
            ' control instead of propagating, so the page still renders.
            msg.ShowException(ex)
        End Try
    End Sub

End Class
