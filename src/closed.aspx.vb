' Shows the page visitors see while the store is closed, and lets a system manager reopen it. On a
' first request, Page_Load fills the meta tags and the personalized stylesheet, and it shows
' pnlAdmin only to an authenticated user who holds SystemManagementPermission. The closed-store
' description is set on every request. The panel's two image buttons either clear
' WebAppSettings.StoreClosed and return to the site root, or go to the admin area.
Option Strict On
Option Explicit On
#Region " Namespaces"
Imports TorriTra.IXNOTRO.Core
#End Region
Public Class Closed
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblContent As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
            ' The panel is hidden first, so any user who is not both authenticated and authorized
            ' keeps it hidden. The nested If checks authentication before the permission is
            ' checked.
            pnlAdmin.Visible = False
            If SOLNOROStore.IsUserAuthenticated Then
                If SOLNOROStore.AuthorizeCurrentUser(Security.RolePermission.SystemManagementPermission) Then
                    pnlAdmin.Visible = True
                End If
            End If
        End If
        ' This line sits outside the IsPostBack block, so the description is reassigned on
        ' postbacks too, such as a click on either button.
        Description.Text = WebAppSettings.StoreClosedDescription
    End Sub
    Protected WithEvents Description As System.Web.UI.WebControls.Label
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents pnlAdmin As System.Web.UI.WebControls.Panel
    Protected WithEvents btnOpenStore As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnGoToAdmin As System.Web.UI.WebControls.ImageButton

    Private Sub btnOpenStore_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOpenStore.Click
        ' The permission is checked again here instead of relying on the panel having been shown.
        ' AndAlso skips AuthorizeCurrentUser when nobody is signed in.
        If SOLNOROStore.IsUserAuthenticated AndAlso SOLNOROStore.AuthorizeCurrentUser(Security.RolePermission.SystemManagementPermission) Then
            WebAppSettings.StoreClosed = False
        End If
        ' The redirect runs whether or not the store was reopened, so an unauthorized click still
        ' lands on the site root.
        Response.Redirect(WebAppSettings.SiteStandardRoot)
    End Sub

    Private Sub btnGoToAdmin_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGoToAdmin.Click
        ' The path is relative, so it resolves against the folder of the current page.
        Response.Redirect("bvadmin/admindefault.aspx")
    End Sub
End Class
