Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Partial Class LoginStatusControl
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'Required by the Web Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Placeholder declaration kept for the Web Form Designer
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The link toggles between Logout and Login according to the store's authentication flag,
        ' and its text comes from the site terms so it can be localized. The "~/" paths are
        ' resolved from the application root, so the link works from any folder depth.
        If SOLNOROStore.IsUserAuthenticated Then
            lnkStatus.Text = Content.SiteTerms.GetTerm("Logout")
            lnkStatus.NavigateUrl = "~/Logout.aspx"
        Else
            lnkStatus.Text = Content.SiteTerms.GetTerm("Login")
            lnkStatus.NavigateUrl = "~/Login.aspx"
        End If
    End Sub


End Class
