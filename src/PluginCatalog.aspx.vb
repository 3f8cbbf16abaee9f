Imports TorriTra.IXNOTRO.Core

Partial Public Class PluginCatalog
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

    ''' <summary>
    ''' Only administrators with catalog settings permission get past these checks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim p() As TorriTra.IXNOTRO.Core.Security.RolePermission = {TorriTra.IXNOTRO.Core.Security.RolePermission.LoginToAdmin}
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(p)
        p = New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CatalogSettings}
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(p)

        If Not (Page.IsPostBack) Then
            MetaKeywordsControl.Content = _
             WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = _
             WebAppSettings.MetaDescription
        End If

        ' This runs on postbacks too. A dynamically added control must be re-created on every
        ' request to keep its events and view state.
        LoadPlugin()

    End Sub

    Private Sub LoadPlugin()
        Dim [module] As String = ""
        Dim strPath As String
        Dim strPluginPath As String

        Const ModulePath = "plugins\admin\catalog"

        ' Request.Params also covers form fields, cookies and server variables, not just the query
        ' string.
        If Not Request.Params("module") Is Nothing Then
            [module] = Request.Params("module")
        End If

        ' Reject module names that could point outside the plugin folder
        If [module].IndexOf("..") >= 0 OrElse [module].IndexOf(":") >= 0 OrElse [module].StartsWith("\") OrElse [module].StartsWith("/") Then
            [module] = ""
        End If

        strPluginPath = System.IO.Path.Combine(Request.PhysicalApplicationPath, ModulePath)
        ' With an empty module name, Combine returns the folder itself. File.Exists is false for a
        ' folder, so nothing is loaded.
        If System.IO.Directory.Exists(strPluginPath) AndAlso System.IO.File.Exists(System.IO.Path.Combine(strPluginPath, [module])) Then
            ' For example, module "Products.ascx" gives "~/plugins/admin/catalog/Products.ascx".
            strPath = "~/" + ModulePath.Replace("\", "/") + "/" + [module]
            Dim pluginWebControlObj As System.Web.UI.UserControl
            pluginWebControlObj = CType(Page.LoadControl(strPath), System.Web.UI.UserControl)
            If Not pluginWebControlObj Is Nothing Then
                ' Clearing first keeps exactly one add-on control in the placeholder.
                plugin1.Controls.Clear()
                plugin1.Controls.Add(pluginWebControlObj)
            End If
        End If

    End Sub

End Class
