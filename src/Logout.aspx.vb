''' <summary>
''' Signs the shopper out (the session ends, with its cart) and goes to the store home.
''' </summary>
Public Class Logout
    Inherits System.Web.UI.Page

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Session.Abandon()
        Response.Redirect(TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot)
    End Sub

End Class
