''' <summary>
''' Diagnostics page limited to users with both permissions checked below.
''' </summary>
Public Class configuration_Diagnostics
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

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
        'Put user code to initialize the page here
        Dim check(0) As TorriTra.IXNOTRO.Core.Security.RolePermission
        check(0) = TorriTra.IXNOTRO.Core.Security.RolePermission.CanAccessPublicAdminPages
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(check)

        ' A new one-element array, since the upper bound is 0, holds the second permission.
        check = New TorriTra.IXNOTRO.Core.Security.RolePermission(0) {}
        check(0) = TorriTra.IXNOTRO.Core.Security.RolePermission.CanAdministerSettings
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(check)

        If Not Page.IsPostBack Then

            'Populate Meta tags
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

    End Sub

End Class
