' SOAP client proxy for a remote bug-reporting web service. The constructor fixes the endpoint
' address. ReportBug sends six strings as one synchronous call and returns the service's single
' untyped result. BeginReportBug and EndReportBug make the same call asynchronously: pass the
' IAsyncResult from Begin to End to get the result.
Imports Microsoft.VisualBasic
Imports Microsoft.ApplicationBlocks.ExceptionManagement
Imports System.Web
Imports TorriTra.WebControls
Imports TorriTra.IXNOTRO.Core

Namespace ZenleLia
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="GarbeTorBugReporterSoap", [Namespace]:="http://www.torritra.example/WebServices/TalleZoer")> _
Public Class GarbeTorBugReporter
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Public Sub New()
        MyBase.New()
        Me.Url = "http://www.torritra.example/webservices/tallezoer/garbetorbugreporter.asmx"
    End Sub

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.torritra.example/WebServices/TalleZoer/ReportBug", RequestNamespace:="http://www.torritra.example/WebServices/TalleZoer", ResponseNamespace:="http://www.torritra.example/WebServices/TalleZoer", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function [ReportBug](ByVal version As String, ByVal location As String, ByVal bugType As String, ByVal description As String, ByVal reportedBy As String, ByVal browserString As String) As Object
        ' The arguments go in the same order as this method's parameters, because the SOAP layer
        ' matches values to parameters by position.
        Dim results() As Object = Me.Invoke("ReportBug", New Object() {version, location, bugType, description, reportedBy, browserString})
        ' The first element of the response array is the service's return value, exposed as Object
        ' because its type is not declared.
        Return results(0)
    End Function

    Public Function [BeginReportBug](ByVal version As String, ByVal location As String, ByVal bugType As String, ByVal description As String, ByVal reportedBy As String, ByVal browserString As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once. The callback, if given, runs when the call finishes, and asyncState is
        ' handed back through the IAsyncResult.
        Return Me.BeginInvoke("ReportBug", New Object() {version, location, bugType, description, reportedBy, browserString}, callback, asyncState)
    End Function

    Public Function [EndReportBug](ByVal asyncResult As System.IAsyncResult) As Object
        ' Waits for the call to finish if it has not already, and raises any error from the remote
        ' call here rather than in Begin.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0), Object)
    End Function


End Class
End Namespace
