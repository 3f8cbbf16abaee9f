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
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminPanel)
        ' Requires AdminPanel and OrderServices, the same pair the unpaid-orders page checks.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.OrderServices)
        ' The meta tags are set on the first request only.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If
    End Sub


End Class
