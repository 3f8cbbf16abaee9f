Imports TorriTra.IXNOTRO.Core
Imports System.Web
Imports System.Web.Services

<WebService(Namespace:="http://store.example/schemas/2005/03/22/WebFarmServices")> _
Public Class WebFarmServices
    Inherits System.Web.Services.WebService

    <WebMethod()> Public Sub ReloadWebAppSettings()
        WebAppSettings.Load()
    End Sub
    <WebMethod()> Public Function GetOrderNumber() As Integer
        Return Orders.OrderNumberGenerator.GenerateNewOrderNumber
    End Function

End Class
