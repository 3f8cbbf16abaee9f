' Loads an admin product plugin, a user control chosen by the "module" request value, into the
' plugin1 container. Page_Load first checks the two permissions, then calls LoadPlugin. LoadPlugin
' builds a path under plugins\admin\product and resolves it to a full path. It loads the control
' only when GetFolderRoot and IsInsideFolder show that path lies inside that folder and the file
' exists.
Imports System
Imports System.io
Imports System.web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class PluginProduct
    Inherits BaseAdminPage

#Region "Web Form Designer Generated Code"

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.StoreAdminOrVendorAdminPermission)
        SOLNOROStore.CheckThisPage(Security.RolePermission.Edit_PluginProduct)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Runs on every request, postbacks included, because a dynamically added control must be
        ' re-created each time for its view state and events to work.
        LoadPlugin()
    End Sub

    Private Sub LoadPlugin()
        Dim fileName As String = ""
        If Not Request.Params("module") Is Nothing Then
            fileName = Request.Params("module")
        End If
        Dim pPath As String = "plugins\admin\product"
        Dim path As String = IO.Path.Combine(Request.PhysicalApplicationPath, pPath)
        If IO.Directory.Exists(path) Then
            Dim filePath As String = IO.Path.Combine(path, fileName)
            Dim root As String = GetFolderRoot(path)
            Dim resolved As String = IO.Path.GetFullPath(filePath)
            ' With root "C:\app\plugins\admin\product\", module "..\x.ascx" resolves to
            ' "C:\app\plugins\admin\x.ascx", which fails the prefix test. An empty module resolves
            ' to the folder itself without its trailing separator, which is shorter than root, so
            ' nothing is loaded.
            If IsInsideFolder(root, resolved) AndAlso IO.File.Exists(resolved) Then
                ' With module "sub\a.ascx" this gives "sub/a.ascx" and then
                ' "~/plugins/admin/product/sub/a.ascx".
                Dim relative As String = resolved.Substring(root.Length).Replace("\", "/")
                Dim fullFile As String = "~/" + pPath.Replace("\", "/") + "/" + relative
                Dim myControl As UserControl = DirectCast(LoadControl(fullFile), UserControl)
                If Not myControl Is Nothing Then
                    ' Clearing first leaves exactly one plugin in the container.
                    plugin1.Controls.Clear()
                    plugin1.Controls.Add(myControl)
                End If
            End If
        End If
    End Sub

    Private Shared Function GetFolderRoot(ByVal folder As String) As String
        Dim root As String = IO.Path.GetFullPath(folder)
        ' The trailing separator keeps a sibling such as "product2" from passing the prefix test.
        If Not root.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
            root = root + IO.Path.DirectorySeparatorChar.ToString()
        End If
        Return root
    End Function

    Private Shared Function IsInsideFolder(ByVal root As String, ByVal fullPath As String) As Boolean
        ' Case-insensitive prefix match, and the path must be longer than root, so root itself
        ' never counts as inside.
        Return fullPath.Length > root.Length AndAlso String.Compare(fullPath.Substring(0, root.Length), root, True) = 0
    End Function
End Class
