Imports System.Web.UI
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' BaseStorePage's switch between the standard and the secure root: its load step runs on a page
''' in this process, outside a web server, with settings from the test database.
''' </summary>
Public Class SslSwitchTests

    ''' <summary>
    ''' An empty subclass gives GetUninitializedObject a concrete type that derives from
    ''' BaseStorePage.
    ''' </summary>
    Private Class SecurePage
        Inherits BaseStorePage
    End Class

    ''' <summary>
    ''' Returns the redirect Page_Load set, or Nothing when it left the page where it was.
    ''' </summary>
    Private Shared Function RedirectOf(ByVal url As String, ByVal requiresSsl As Boolean) As String
        Dim uri As New Uri(url)
        Dim response As New HttpResponse(New IO.StringWriter)
        ' HttpRequest takes the query without its leading "?", hence the TrimStart.
        Dim context As New HttpContext(New HttpRequest("default.aspx", url, uri.Query.TrimStart("?"c)), response)
        ' Page's constructor needs a hosted site, so the page is made without it.
        Dim page As SecurePage = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(SecurePage)), SecurePage)
        page.RequiresSSL = requiresSsl
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' Page's private fields are filled by hand because its constructor never ran, so Page_Load
        ' can reach context, request and response.
        GetType(Page).GetField("_context", flags).SetValue(page, context)
        GetType(Page).GetField("_request", flags).SetValue(page, context.Request)
        GetType(Page).GetField("_response", flags).SetValue(page, response)
        Try
            ' Any exception from Page_Load arrives wrapped in TargetInvocationException and is
            ' swallowed; only the RedirectLocation set before it counts.
            GetType(BaseStorePage).GetMethod("Page_Load", flags).Invoke(page, New Object() {page, EventArgs.Empty})
        Catch ex As Reflection.TargetInvocationException
        End Try
        Return response.RedirectLocation
    End Function

    <Fact>
    Public Sub PagesThatRequireSslMoveToTheSecureRoot()
        TestSite.UseTestDatabase()
        Dim root As String = WebAppSettings.SiteSecureRoot
        Try
            ' Settings are written to the database, then reloaded, because WebAppSettings caches
            ' them.
            TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_WebAppSetting SET SettingValue = 'https://Secure.Example:8443/Shop/' WHERE SettingName = 'SiteSecureRoot'")
            TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_WebAppSetting SET SettingValue = '1' WHERE SettingName = 'UseSsl'")
            WebAppSettings.Load()
            ' The secure root comes out lowercased while the page name keeps its case and the
            ' query stays encoded: %2520 is not decoded to %20.
            Assert.Equal("https://secure.example:8443/shop/Checkout.aspx?x=a%2520b", RedirectOf("http://127.0.0.1:8080/Checkout.aspx?x=a%2520b", True))
            ' With RequiresSSL off, no redirect happens even while UseSsl is on.
            Assert.Null(RedirectOf("http://127.0.0.1:8080/Checkout.aspx", False))
        Finally
            ' The old root is restored, but UseSsl is always set back to '0' whatever it was
            ' before.
            TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p0 WHERE SettingName = 'SiteSecureRoot'", root)
            TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_WebAppSetting SET SettingValue = '0' WHERE SettingName = 'UseSsl'")
            WebAppSettings.Load()
        End Try
    End Sub

End Class
