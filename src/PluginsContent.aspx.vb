Imports System.io
Imports TorriTra.IXNOTRO.Core

Public Class PluginsContent

  Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

  Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
  Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
  Protected WithEvents plugin1 As System.Web.UI.WebControls.PlaceHolder

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

  'This call is required by the Web Form Designer.
  <DebuggerStepThrough()> _
  Private Sub InitializeComponent()

  End Sub

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

#End Region

#Region " Page Events "

  Private Sub Page_Load( _
          ByVal sender As System.Object, _
          ByVal e As System.EventArgs) _
          Handles MyBase.Load
    'Security Check - Ensure User has required permissions to use this page
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanManageSettings})
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanViewCustomContent})

    If Not Page.IsPostBack Then
      MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
      MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
    End If

    ' The plugin is loaded on every request so that its controls and events keep working across
    ' postbacks.
    LoadPlugin()

  End Sub

#End Region

  Private Sub LoadPlugin()
    Dim webPath As String
    Dim physPath As String

    Dim module_str As String = ""
    If Request.Params("module") IsNot Nothing Then
      module_str = Request.Params("module")
    End If

    webPath = "plugins\admin\content"
    physPath = IO.Path.Combine(Request.PhysicalApplicationPath, webPath)

    ' does the plugins dir exist?
    If Directory.Exists(physPath) AndAlso _
        IsInsideFolder(physPath, IO.Path.Combine(physPath, module_str)) AndAlso _
        File.Exists(IO.Path.Combine(physPath, module_str)) Then


      ' LoadControl takes a virtual path with forward slashes, for example
      ' "~/plugins/admin/content/" followed by the module value.
      Dim fileName As String = "~/" & webPath.Replace("\", "/") & "/" & module_str
      Dim Plugin As System.Web.UI.UserControl = CType(LoadControl(fileName), System.Web.UI.UserControl)

      ' Show the loaded plugin
      If Plugin IsNot Nothing Then
        ' The placeholder is cleared first so that it only ever shows one plugin.
        plugin1.Controls.Clear()
        plugin1.Controls.Add(Plugin)
      End If
    End If
  End Sub

  Private Function IsInsideFolder(ByVal folder As String, ByVal candidate As String) As Boolean
    Dim basePath As String = IO.Path.GetFullPath(folder)
    ' The trailing separator stops a sibling folder like "content2" from passing the prefix match
    ' against "content".
    If Not basePath.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
      basePath &= IO.Path.DirectorySeparatorChar.ToString()
    End If
    Dim fullPath As String = IO.Path.GetFullPath(candidate)
    ' The comparison ignores case because Windows paths do.
    Return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
  End Function

End Class
