Imports TorriTra

''' <summary>
''' Lists each .ascx file in plugins\admin\content as a link to PluginContent.aspx.
''' </summary>
Public Class AdminContentMenu
    Inherits System.Web.UI.UserControl

    Protected WithEvents litPlugins As System.Web.UI.WebControls.Literal

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            LoadPlugins()
        End If
    End Sub

    Private Sub LoadPlugins()
        Dim AppPath As String
        Dim PluginPath As String

        Try
            AppPath = Request.PhysicalApplicationPath
            PluginPath = System.IO.Path.Combine(AppPath, "plugins\admin\content\")

            ' If there is no plug-in folder, the literal stays empty with no header row.
            If Not System.IO.Directory.Exists(PluginPath) Then Return

            Dim Files As String() = System.IO.Directory.GetFiles(PluginPath, "*.ascx")

            If Files.Length > 0 Then
                ' AddHeader assigns the text and AddPlugin appends to it, so the header must come
                ' first.
                Me.AddHeader()
                Dim i As Integer
                For i = 0 To Files.Length - 1
                    ' Index 0, 2, 4 gets ItemStyle1 and 1, 3, 5 gets AlternateItemStyle1.
                    If (i Mod 2 = 0) Then
                        Me.AddPlugin(System.IO.Path.GetFileName(Files(i)), False)
                    Else
                        Me.AddPlugin(System.IO.Path.GetFileName(Files(i)), True)
                    End If
                Next i
            End If
        Catch Ex As System.Exception
            ' An error is logged, and the rows already added stay in place.
            IXNOTRO.Core.EventLog.LogEvent(Ex)
        End Try

    End Sub

    Private Sub AddHeader()
        litPlugins.Text = "<tr>" & _
            "<td class=""AlternateItemStyle1"" height=""25""><hr></td></tr>"
    End Sub

    Private Sub AddPlugin(ByVal moduleName As String, ByVal odd As Boolean)

        'plugin content starts with...
        Dim sbHTML As New System.Text.StringBuilder
        sbHTML.Append("<tr>")
        'alternate cell styles
        If odd = True Then
            sbHTML.Append("<td class=""AlternateItemStyle1"" height=""25"">")
        Else
            sbHTML.Append("<td class=""ItemStyle1"" height=""25"">")
        End If
        ' The module value is the file name with its extension.
        sbHTML.Append("<a href=""PluginContent.aspx?module=")
        sbHTML.Append(moduleName)
        sbHTML.Append(""">")
        sbHTML.Append("<span>")
        ' The link text drops the extension and turns underscores into spaces, e.g.
        ' "Edit_Pages.ascx" shows as "Edit Pages".
        sbHTML.Append(System.IO.Path.GetFileNameWithoutExtension(moduleName).Replace("_", " "))
        sbHTML.Append("</span>")
        sbHTML.Append("</a></td></tr>")

        Me.litPlugins.Text &= sbHTML.ToString()
    End Sub

End Class
