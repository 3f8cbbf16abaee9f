' Builds the admin orders plugin menu. On first load, LoadPlugins scans plugins\admin\orders under
' the application root for .ascx files. It writes a separator row through AddHeader, then one link
' row per file through AddPlugin, all into litPlugins. Exceptions are logged to the core event log
' instead of reaching the page.
Imports System.IO
Imports System.Text
Imports TorriTra.IXNOTRO.Core


Partial Class AdminOrdersMenu
    Inherits System.Web.UI.UserControl

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            LoadPlugins()
        End If
    End Sub

    Private Sub LoadPlugins()
        Try
            Dim pluginFolder As String
            Dim curPhysicalPath As String
            curPhysicalPath = Request.PhysicalApplicationPath()
            pluginFolder = Path.Combine(curPhysicalPath, "plugins\admin\orders\")

            ' Check if the path exists.
            If Directory.Exists(pluginFolder) Then
                Dim pluginPaths As String()
                pluginPaths = Directory.GetFiles(pluginFolder, "*.ascx")
                ' The separator is written only when at least one plugin file exists, so an empty
                ' or missing folder leaves the literal untouched.
                If pluginPaths.Length > 0 Then
                    AddHeader()
                End If

                For i As Integer = 0 To pluginPaths.Length - 1
                    ' Styles alternate by position: index 0 gets ItemStyle1, index 1 gets
                    ' AlternateItemStyle1, and index 2 gets ItemStyle1 again.
                    If i Mod 2 = 0 Then
                        AddPlugin(Path.GetFileName(pluginPaths(i)), False)
                    Else
                        AddPlugin(Path.GetFileName(pluginPaths(i)), True)
                    End If
                Next
            End If
        Catch ex As Exception
            TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
    End Sub
    Private Sub AddHeader()
        ' This assigns rather than appends, so it must run before any AddPlugin call or it would
        ' wipe the rows already added.
        litPlugins.Text = "<tr><td class=""AlternateItemStyle1"" height=""25""><hr></td></tr>"
    End Sub
    Private Sub AddPlugin(ByVal moduleName As String, ByVal odd As Boolean)
        Dim sb As New StringBuilder
        sb.Append("<tr>")
        If odd Then
            sb.Append("<td class=""AlternateItemStyle1"" height=""25"">")
        Else
            sb.Append("<td class=""ItemStyle1"" height=""25"">")
        End If
        sb.Append("<a href=""PluginOrders.aspx?module=")
        sb.Append(moduleName)
        sb.Append(""">")
        sb.Append("<span>")
        ' The link carries the full file name, while the label drops the extension and turns
        ' underscores into spaces, so Order_Export.ascx shows as Order Export.
        sb.Append(Path.GetFileNameWithoutExtension(moduleName).Replace("_", " "))
        sb.Append("</span>")
        sb.Append("</a>")
        sb.Append("</td>")
        sb.Append("</tr>")
        litPlugins.Text &= sb.ToString
    End Sub

End Class
