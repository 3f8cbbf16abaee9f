' A popup page that shows one store policy, chosen by the "Policy" request value. On the first
' request only, Page_Load fills the meta tags, the personalized stylesheet and the page title. It
' then passes the value to LoadPolicy, or shows a warning when the value is absent. LoadPolicy
' maps the value to one of five policy kinds, sets the heading from a site term with a fixed
' fallback, and binds that kind's policies to the grid.
Imports TorriTra.IXNOTRO.Core

Public Class PolicyPopup
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents dgPolicy As System.Web.UI.WebControls.DataGrid
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All setup happens only on the first request, so a postback does not reload the policy or
        ' reset the header controls.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            Me.CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet

            Me.PageTitle = "Policy"

            ' Request.Params also searches form, cookie and server values. Only a missing key
            ' gives this warning; an empty value still reaches LoadPolicy and ends in Case Else.
            If Request.Params("Policy") Is Nothing Then
                msg.ShowWarning("No policy type was selected.")
            Else
                LoadPolicy(Request.Params("Policy"))
            End If
        End If
    End Sub

    Private Sub LoadPolicy(ByVal policyMode As String)
        Try
            ' ToUpper makes the match case-insensitive. For example, "shipping" becomes "SHIPPING"
            ' and picks the Shipping branch.
            Select Case policyMode.ToUpper
                ' "TERMS" binds the Sales policy type; no type is named after terms.
                Case "TERMS"
                    lblTitle.Text = Content.SiteTerms.GetTerm("TermsAndConditions")
                    ' A site term that is blank or only whitespace falls back to the fixed English
                    ' heading.
                    If lblTitle.Text.Trim.Length < 1 Then lblTitle.Text = "Terms and Conditions"
                    dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.Sales)
                    dgPolicy.DataBind()
                Case "SHIPPING"
                    lblTitle.Text = Content.SiteTerms.GetTerm("ShippingPolicy")
                    If lblTitle.Text.Trim.Length < 1 Then lblTitle.Text = "Shipping Policy"
                    dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.Shipping)
                    dgPolicy.DataBind()
                Case "AFFILIATE"
                    lblTitle.Text = Content.SiteTerms.GetTerm("AffiliateTermsAndConditions")
                    If lblTitle.Text.Trim.Length < 1 Then lblTitle.Text = "Affiliate Terms and Conditions"
                    dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.Affiliate)
                    dgPolicy.DataBind()
                Case "RETURNS"
                    lblTitle.Text = Content.SiteTerms.GetTerm("ReturnPolicy")
                    If lblTitle.Text.Trim.Length < 1 Then lblTitle.Text = "Return Policy"
                    dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.Returns)
                    dgPolicy.DataBind()
                Case "PRIVACY"
                    lblTitle.Text = Content.SiteTerms.GetTerm("PrivacyPolicy")
                    If lblTitle.Text.Trim.Length < 1 Then lblTitle.Text = "Privacy Policy"
                    dgPolicy.DataSource = ContentServices.Policies.GetByType(Content.PolicyTypes.Privacy)
                    dgPolicy.DataBind()
                Case Else
                    msg.ShowError("Unknown policy type!")
            End Select
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

End Class
