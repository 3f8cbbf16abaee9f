Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Customer Service: the store's contact details as the contact settings page saves them (site
''' name, contact e-mail, contact address and the other contact information).
''' </summary>
Public Class Contact
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents TitleLabel As Label
    Protected WithEvents SiteNameLabel As Label
    Protected WithEvents AddressLabel As Label
    Protected WithEvents EmailLink As HyperLink
    Protected WithEvents OtherContactInfoLabel As Label

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fields are filled only on the first request; on a postback the labels keep their text
        ' through view state.
        If Page.IsPostBack Then Return
        MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
        MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
        ' The same site term is both the browser title and the page heading, so changing the term
        ' changes both.
        PageTitle = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("CustomerService")
        TitleLabel.Text = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("CustomerService")
        ' A Label renders its Text as raw HTML, so the site name is encoded; the e-mail link text
        ' is encoded the same way.
        SiteNameLabel.Text = Server.HtmlEncode(WebAppSettings.SiteName)
        AddressLabel.Text = ContactServices.Addresses.ToHtmlString(WebAppSettings.ContactAddress)
        EmailLink.Text = Server.HtmlEncode(WebAppSettings.ContactEmail)
        EmailLink.NavigateUrl = "mailto:" & WebAppSettings.ContactEmail
        ' A contact e-mail that is empty or only spaces hides the link, so no bare mailto is
        ' shown.
        EmailLink.Visible = WebAppSettings.ContactEmail.Trim.Length > 0
        Dim other As DataTable = ContentServices.Policies.GetByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.OtherContactInfo)
        ' Only the first policy row of that type is shown; with no row, the label keeps the text
        ' it has in the markup.
        If other.Rows.Count > 0 Then OtherContactInfoLabel.Text = CStr(other.Rows(0)("Description"))
    End Sub

End Class
