' Stand-in for the vendor's bug report service
' (http://www.torritra.example/webservices/tallezoer/garbetorbugreporter.asmx), which
' ZenleLia.GarbeTorBugReporter calls when a shopper sends BugReport.aspx. Served on this machine
' from stubs/services/ (see scripts/apache-services.conf); the store reaches it through the
' system.net/defaultProxy setting of its web.config.
Imports System.IO
Imports System.Web.Services

Namespace StandIns

    ''' <summary>
    ''' Answers ReportBug by appending the report to App_Data/bugreports.txt (one block of
    ''' "field: value" lines per report, ending in a blank line) and returning True.
    ''' </summary>
    <WebService(Namespace:="http://www.torritra.example/WebServices/TalleZoer")> _
    <WebServiceBinding(Name:="GarbeTorBugReporterSoap")> _
    Public Class GarbeTorBugReporterService
        Inherits WebService

        Private Shared ReadOnly FileLock As New Object()

        <WebMethod()> _
        Public Function ReportBug(ByVal version As String, ByVal location As String, ByVal bugType As String, ByVal description As String, ByVal reportedBy As String, ByVal browserString As String) As Object
            Dim report As String = "time: " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbLf & _
                "version: " & version & vbLf & _
                "location: " & location & vbLf & _
                "bugType: " & bugType & vbLf & _
                "description: " & description & vbLf & _
                "reportedBy: " & reportedBy & vbLf & _
                "browser: " & browserString & vbLf & vbLf
            SyncLock FileLock
                File.AppendAllText(Server.MapPath("~/App_Data/bugreports.txt"), report)
            End SyncLock
            Return True
        End Function

    End Class

End Namespace
