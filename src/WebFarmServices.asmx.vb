Imports TorriTra.IXNOTRO.Core
Imports System.Web
Imports System.Web.Services

''' <summary>
''' Each method checks the token against the web service token store for the Anything permission;
''' the token is passed ByRef, so a TokenRejected flag set here is returned to the caller.
''' </summary>
<WebService(Namespace:="http://store.example/schemas/2005/03/22/WebFarmServices")> _
Public Class WebFarmServices
    Inherits System.Web.Services.WebService

    <WebMethod()> Public Sub ReloadWebAppSettings(ByRef token As Membership.AuthenticationToken)
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            WebAppSettings.Load()
        Else
            token.TokenRejected = True
        End If
    End Sub
    <WebMethod()> Public Function GetOrderNumber(ByRef token As Membership.AuthenticationToken) As Integer
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.Anything) Then
            Return Orders.OrderNumberGenerator.GenerateNewOrderNumber
        Else
            token.TokenRejected = True
            ' A value of -1 marks a rejected call, alongside the flag set on the token.
            Return -1
        End If
    End Function

End Class
