Imports System.IO
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Hosts one reports plug-in (PluginReports.aspx?module=, a link of the reports menu): the .ascx of
''' that name in plugins\admin\Reports, as PluginContent.aspx does for content plug-ins. A module
''' outside that folder or not in it leaves the page empty.
''' </summary>
Public Class PluginReports
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents plugin1 As System.Web.UI.WebControls.PlaceHolder

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceAdmin}))
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceReports}))
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Loaded on every request so that the plug-in's controls keep their state and events.
        LoadPlugin()
    End Sub

    Private Sub LoadPlugin()
        Dim module_str As String = Request.Params("module") & ""
        Dim webPath As String = "plugins\admin\Reports"
        Dim physPath As String = Path.Combine(Request.PhysicalApplicationPath, webPath)
        If Directory.Exists(physPath) AndAlso IsInsideFolder(physPath, Path.Combine(physPath, module_str)) AndAlso File.Exists(Path.Combine(physPath, module_str)) Then
            Dim Plugin As System.Web.UI.UserControl = CType(LoadControl("~/" & webPath.Replace("\", "/") & "/" & module_str), System.Web.UI.UserControl)
            If Plugin IsNot Nothing Then
                plugin1.Controls.Clear()
                plugin1.Controls.Add(Plugin)
            End If
        End If
    End Sub

    Private Function IsInsideFolder(ByVal folder As String, ByVal candidate As String) As Boolean
        Dim basePath As String = Path.GetFullPath(folder)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then basePath &= Path.DirectorySeparatorChar.ToString()
        Return Path.GetFullPath(candidate).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
