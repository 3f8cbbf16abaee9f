Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace EvneZa
    
    ''' <summary>
    ''' SOAP client proxy for the EvdaNos web service. The attributes name its SOAP binding and
    ''' namespace, and the base class does the HTTP transport and XML serialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="EvdaNosSoap", [Namespace]:="http://www.vendor.example/WebServices/EvdaNos")>  _
    Public Class EvdaNos
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Default endpoint. Callers can set Url after construction to point the proxy
            ' elsewhere.
            Me.Url = "http://www.vendor.example/WebServices/EvdaNos/EvdaNos.asmx"
        End Sub
        
        ''' <summary>
        ''' Document/literal call with wrapped parameters. The SOAP action and namespaces in the
        ''' attribute must match the service's contract.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/WebServices/EvdaNos/GetGarbeTor2Headlines", RequestNamespace:="http://www.vendor.example/WebServices/EvdaNos", ResponseNamespace:="http://www.vendor.example/WebServices/EvdaNos", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGarbeTor2Headlines() As System.Data.DataSet
            ' Sends an empty argument array because the operation takes no parameters, then casts
            ' the first returned value to a DataSet.
            Dim results() As Object = Me.Invoke("GetGarbeTor2Headlines", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Starts the same call asynchronously. Pass the returned IAsyncResult to
        ''' EndGetGarbeTor2Headlines to collect the DataSet.
        ''' </summary>
        Public Function BeginGetGarbeTor2Headlines(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetGarbeTor2Headlines", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetGarbeTor2Headlines(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
End Namespace
