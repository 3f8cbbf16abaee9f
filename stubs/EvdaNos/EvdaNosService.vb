' Stand-in for the vendor's EvdaNos web service (http://www.vendor.example/WebServices/EvdaNos/EvdaNos.asmx),
' which EvneZa.EvdaNos calls for the headlines on the admin dashboard. Served on this machine from
' stubs/services/ (see scripts/apache-services.conf); the store reaches it through the
' system.net/defaultProxy setting of its web.config.
Imports System.Data
Imports System.Web.Services

Namespace StandIns

    ''' <summary>
    ''' Answers GetGarbeTor2Headlines with the headlines kept in App_Data/headlines.xml (a DataSet
    ''' of Headline rows with ID, Title, Description and DatePosted).
    ''' </summary>
    <WebService(Namespace:="http://www.vendor.example/WebServices/EvdaNos")> _
    <WebServiceBinding(Name:="EvdaNosSoap")> _
    Public Class EvdaNosService
        Inherits WebService

        <WebMethod()> _
        Public Function GetGarbeTor2Headlines() As DataSet
            Dim ds As New DataSet("Headlines")
            ds.ReadXml(Server.MapPath("~/App_Data/headlines.xml"))
            Return ds
        End Function

    End Class

End Namespace
