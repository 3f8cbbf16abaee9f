' Makes the store's HTTPS calls to outside services reach their stand-ins on this machine. The
' store's web.config names this class in system.net/webRequestModules for the HTTPS addresses of
' those services (FedEx's gateway, https://gateway.fedex.com/GatewayDC); a request for such an
' address is sent as plain HTTP to the same host and path, so that the store's
' system.net/defaultProxy takes it to the stand-ins' site (stubs/services on 127.0.0.1:8081). The
' callers' fixed URLs stay as they are.
Imports System.Net

Namespace StandIns

    ''' <summary>
    ''' Creates, for an https:// address, the ordinary web request for the same address under
    ''' http:// (default port).
    ''' </summary>
    Public Class PlainHttpRequestCreator
        Implements IWebRequestCreate

        Public Function Create(ByVal uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Dim plain As New UriBuilder(uri)
            plain.Scheme = Uri.UriSchemeHttp
            plain.Port = -1
            Return WebRequest.CreateDefault(plain.Uri)
        End Function

    End Class

End Namespace
