Imports System.Text
Imports System.IO
Imports System.Web.HttpContext
Imports TorriTra.IXNOTRO.Core

Partial Class AdminPeopleMenu
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here

        If Not Page.IsPostBack Then
            ' The menu is built only on the first request. On postback, the Literal keeps its text
            ' through view state.
            LoadPlugins()
        End If

    End Sub

    Private Sub LoadPlugins()
        Try
            Dim rootPluginPath As String
            Dim ApplicationPath As String = Request.PhysicalApplicationPath
            rootPluginPath = System.IO.Path.Combine(ApplicationPath, "plugins\admin\people\")

            If System.IO.Directory.Exists(rootPluginPath) Then
                ' Only .ascx files directly in this folder are listed, in the order the file
                ' system returns them.
                Dim menuItems() As String = System.IO.Directory.GetFiles(rootPluginPath, "*.ascx")
                If menuItems.Length > 0 Then
                    ' The header is written only when at least one plugin exists. It assigns Text,
                    ' so it must run before AddPlugin appends rows.
                    AddHeader()
                    Dim i As Integer
                    For i = 0 To menuItems.Length - 1
                        ' The index is zero-based, so the first row uses ItemStyle1 and the rows
                        ' then alternate.
                        If i Mod 2 = 0 Then
                            AddPlugin(System.IO.Path.GetFileName(menuItems(i)), False)
                        Else
                            AddPlugin(System.IO.Path.GetFileName(menuItems(i)), True)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Any error is logged, and the menu keeps whatever rows were built so far.
            EventLog.LogEvent(ex)
        End Try
    End Sub

    Private Sub AddHeader()
        ' add the header for plugins
        litPlugins.Text = "<tr><td class=""AlternateItemStyle1"" height=""25""><hr></td></tr>"

    End Sub

    Private Sub AddPlugin(ByVal moduleName As String, ByVal odd As Boolean)
        Dim s As New StringBuilder
        s.Append("<tr>")
        If odd Then
            s.Append("<td class=""AlternateItemStyle1"" height=""25"">")
        Else
            s.Append("<td class=""ItemStyle1"" height=""25"">")
        End If
        s.Append("<a href=""PluginPeople.aspx?module=")
        s.Append(moduleName)
        s.Append("""><span>")
        ' The label is the file name without its extension, with underscores turned into spaces.
        ' For example, "Edit_Users.ascx" becomes "Edit Users".
        s.Append(System.IO.Path.GetFileNameWithoutExtension(moduleName).Replace("_", " "))
        s.Append("</span></a></td></tr>")
        litPlugins.Text &= s.ToString()
    End Sub

End Class
