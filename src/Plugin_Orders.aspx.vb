' Hosts one order-area plugin user control, chosen by the "module" request parameter, inside the
' plugin1 placeholder. Page_Load runs the two permission checks, fills the meta tags on the first
' request only, then calls LoadPlugin on every request. LoadPlugin turns the module value into a
' file under plugins\admin\orders, rejects any path that resolves outside that folder, and loads
' the file as a control.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports System.IO

Public Class PluginOrders
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents plugin1 As System.Web.UI.WebControls.PlaceHolder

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
        ' Both checks run on every request, postbacks included, and before any plugin is loaded.
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanViewSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanViewOrders)

        If Me.Page.IsPostBack = False Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' Controls added at run time are not rebuilt by ASP.NET, so the plugin must be added again
        ' on each postback for its events and view state to work.
        LoadPlugin()
    End Sub

    Private Sub LoadPlugin()
        Dim ModuleName As String = ""
        ' With no module parameter the name stays empty, and the later prefix check then rejects
        ' the bare folder path.
        If Not Request.Params("module") Is Nothing Then
            ModuleName = Request.Params("module")
        End If

        Dim relPath As String = "plugins\admin\orders"

        Dim fullPath As String = Path.Combine(Request.PhysicalApplicationPath, relPath)
        If Directory.Exists(fullPath) Then

        Else
            Return
        End If

        ' The trailing separator stops a sibling folder such as "orders2" from passing as inside
        ' "orders".
        Dim basePath As String = Path.GetFullPath(fullPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim modulePath As String = Path.GetFullPath(Path.Combine(fullPath, ModuleName))
        ' A module value like "..\..\web.config" resolves above the plugin folder, fails this
        ' prefix test, and leaves the placeholder empty.
        If Not modulePath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        If File.Exists(modulePath) Then
            ' For module "sub\report.ascx" this yields "~/plugins/admin/orders/sub/report.ascx".
            Dim vPath As String = "~/" & relPath.Replace("\", "/") & "/" & modulePath.Substring(basePath.Length).Replace("\", "/")
            Dim uc As UserControl = CType(LoadControl(vPath), UserControl)
            If Not uc Is Nothing Then
                ' Clearing first means the placeholder holds only this plugin.
                Me.plugin1.Controls.Clear()
                Me.plugin1.Controls.Add(uc)
            End If
        End If
    End Sub
End Class
