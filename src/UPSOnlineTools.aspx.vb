''' <summary>
''' This page has no actions of its own. It only checks permissions and fills in the meta tags.
''' </summary>
Public Class Orders_UPSOnlineTools
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Protected WithEvents MetaDescriptionControl As BVSoftware.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As BVSoftware.WebControls.MetaTag

    Protected WithEvents msg As BVSoftware.WebControls.WebPageMessage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BVSoftware.BVC.Core.BVC2004Store.CheckThisPage(BVSoftware.BVC.Core.Security.RolePermission.AdminPanel)
        ' Requires AdminPanel and OrderServices, the same pair the unpaid-orders page checks.
        BVSoftware.BVC.Core.BVC2004Store.CheckThisPage(BVSoftware.BVC.Core.Security.RolePermission.OrderServices)
        ' The meta tags are set on the first request only.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = BVSoftware.BVC.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = BVSoftware.BVC.Core.WebAppSettings.MetaDescription
        End If
    End Sub


End Class
