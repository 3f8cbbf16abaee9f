Imports System.IO

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Facts about the files the store runs from, for the admin pages and the bug report.
    ''' </summary>
    Public Class DiagnosticServices

        ''' <summary>
        ''' The version resource of the file at the path, or Nothing when there is no such file.
        ''' </summary>
        Public Shared Function GetAssemblyVersionInfo(ByVal path As String) As System.Diagnostics.FileVersionInfo
            If path Is Nothing OrElse Not File.Exists(path) Then Return Nothing
            Return System.Diagnostics.FileVersionInfo.GetVersionInfo(path)
        End Function

        ''' <summary>
        ''' The file version of the named assembly in the site's bin folder. The core is built into
        ''' the site's own assembly, so a name that is not there (such as the core's old file name)
        ''' gives that assembly's version.
        ''' </summary>
        Public Shared Function GetAssemblyVersionNumber(ByVal fileName As String) As String
            Dim f As String = Path.Combine(If(HttpContext.Current Is Nothing, AppDomain.CurrentDomain.BaseDirectory, HttpRuntime.BinDirectory), fileName & "")
            If Not File.Exists(f) Then f = GetType(DiagnosticServices).Assembly.Location
            Dim v As String = System.Diagnostics.FileVersionInfo.GetVersionInfo(f).FileVersion
            If v Is Nothing OrElse v.Length = 0 Then v = System.Reflection.AssemblyName.GetAssemblyName(f).Version.ToString()
            Return v
        End Function

    End Class

End Namespace
