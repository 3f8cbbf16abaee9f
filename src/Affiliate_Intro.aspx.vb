Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The affiliate program's introduction (the affiliate settings' introduction text), with the way
''' to sign up (Affiliate_Signup.aspx, whose Cancel comes back here).
''' </summary>
Public Class Affiliate_Intro
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents IntroductionLabel As Label
    Protected WithEvents SignupLink As HyperLink

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack Then Return
        MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
        MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
        PageTitle = "Affiliate Program"
        IntroductionLabel.Text = ContentServices.Policies.GetDescriptionOnlyByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.Affiliate)
    End Sub

End Class
