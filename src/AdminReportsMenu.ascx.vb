' On first load, scans the application's plugins\admin\Reports folder for .ascx files and renders
' one table row with a link per file into the litPlugins literal. LoadPlugins writes a header row
' first and then has AddPlugin append one row per file, alternating cell styles by position in the
' file list. Each link opens PluginReports.aspx with the file name as the module value. Any error
' during the scan is logged to the event log instead of being shown on the page.
Imports System.Text
Imports System.IO
Imports Microsoft.ApplicationBlocks.ExceptionManagement
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Public Class AdminReportsMenu
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents litPlugins As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The folder is scanned only on the first request, not on postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If (Not Page.IsPostBack) Then
            LoadPlugins()
        End If

    End Sub

    Private Sub LoadPlugins()
        Try
            Dim appPath As String = Request.PhysicalApplicationPath
            Dim pluginPath As String = Path.Combine(appPath, "plugins\admin\Reports\")
            If Directory.Exists(pluginPath) Then
                Dim f() As String = Directory.GetFiles(pluginPath, "*.ascx")
                If f.Length > 0 Then
                    ' The header must come first because AddHeader assigns the literal's text,
                    ' which clears anything added earlier, while AddPlugin appends to it.
                    AddHeader()
                    For x As Integer = 0 To f.Length - 1
                        ' The style depends on position in the returned list. For files a, b and
                        ' c, index 0 and 2 get ItemStyle1 and index 1 gets AlternateItemStyle1.
                        If (x Mod 2 = 0) Then
                            AddPlugin(Path.GetFileName(f(x)), False)
                        Else
                            AddPlugin(Path.GetFileName(f(x)), True)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Rows added before the failure stay in the literal.
            EventLog.LogEvent(ex)
        End Try
    End Sub

    Private Sub AddHeader()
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
        sb.Append("<a href=""PluginReports.aspx?module=")
        sb.Append(moduleName)
        sb.Append("""><span>")
        ' The visible label is the file name without extension, with underscores shown as spaces,
        ' so "Sales_By_Month.ascx" shows as "Sales By Month".
        sb.Append(Path.GetFileNameWithoutExtension(moduleName).Replace("_", " "))
        sb.Append("</span></a></td></tr>")
        litPlugins.Text &= sb.ToString
    End Sub

End Class
