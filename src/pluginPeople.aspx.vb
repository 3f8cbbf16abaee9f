' Loads a user control named by the "module" request parameter from the plugins\admin\people
' folder under the application root and puts it in the plugin1 placeholder. The named file must
' exist, and IsInsideFolder must confirm that its full path lies inside that folder. A missing
' parameter, a missing folder or a failed check leaves the placeholder unchanged. Page_Load checks
' two permissions and then calls LoadPlugin on every request.
Imports System.Web.UI
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core


Public Class PluginPeople
    Inherits BaseAdminPage

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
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

        SOLNOROStore.CheckThisPage(RolePermission.GlobalAdmin)

        SOLNOROStore.CheckThisPage(RolePermission.Customers)

        ' Put user code to initialize the page here
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

        End If

        ' LoadPlugin is called on postbacks too, because a dynamically added control has to be
        ' recreated on each request to take part in postback handling.
        LoadPlugin()


    End Sub

    Private Sub LoadPlugin()
        Dim uc As UserControl
        Dim plugin As String = ""
        Dim controlPath As String
        Dim physicalPath As String

        If Not Request.Params("module") Is Nothing Then
            plugin = Request.Params("module")
        End If
        controlPath = "plugins\admin\people"
        physicalPath = IO.Path.Combine(Request.PhysicalApplicationPath, controlPath)
        If IO.Directory.Exists(physicalPath) Then
            Dim pluginFile As String = IO.Path.Combine(physicalPath, plugin)
            If IsInsideFolder(physicalPath, pluginFile) AndAlso IO.File.Exists(pluginFile) Then
                ' Builds an app-relative virtual path from the same folder. For example,
                ' module=list.ascx gives ~/plugins/admin/people/list.ascx.
                Dim finalPath As String = "~/" + controlPath.Replace("\", "/") + "/" + plugin
                uc = CType(LoadControl(finalPath), UserControl)
                If Not uc Is Nothing Then
                    plugin1.Controls.Clear()
                    plugin1.Controls.Add(uc)

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Normalizes both paths with GetFullPath and returns True only if the file path starts with
    ''' the base folder plus a trailing separator, compared case-insensitively, and is longer than
    ''' it. Example: a module of ..\x.ascx resolves outside the folder, so the prefix fails. An
    ''' empty module resolves to the folder itself, which is shorter than the base plus separator,
    ''' so the result is False.
    ''' </summary>
    Private Function IsInsideFolder(ByVal basePath As String, ByVal filePath As String) As Boolean
        Dim fullBase As String = IO.Path.GetFullPath(basePath)
        ' Adding the separator keeps a neighbouring folder such as people2 from passing as a match
        ' for people.
        If Not fullBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
            fullBase = fullBase & IO.Path.DirectorySeparatorChar
        End If
        Dim fullFile As String = IO.Path.GetFullPath(filePath)
        Return fullFile.Length > fullBase.Length AndAlso String.Compare(fullFile, 0, fullBase, 0, fullBase.Length, True) = 0
    End Function

End Class
