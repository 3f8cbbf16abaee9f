''' <summary>
''' The store's front door over HTTP: home page, store closed, setup page, not configured.
''' </summary>
Public Class StoreFrontTests

    ''' <summary>
    ''' Checks pieces of the home page served by the running store: the header link, footer, the
    ''' category list and login status controls, an empty product count and the welcome text.
    ''' Redirects are then turned off so that b.Url holds the address the search post redirects to.
    ''' The space in "blue shoes" is expected to arrive in the query as "+".
    ''' </summary>
    <Fact>
    Public Sub HomePageRendersTheStoreFrameFromTheDatabase()
        Dim b As New Browser
        Dim html As String = b.Get("default.aspx")
        Assert.Contains(">Shopping Cart</a>", html)
        Assert.Contains("&copy; My Store", html)
        Assert.Contains("CategoryList1_TitleLabel", html)
        Assert.Contains("LoginStatusControl1_lnkStatus", html)
        Assert.Contains("0 Products", html)
        Assert.Contains("Welcome to our store", html)
        b.FollowRedirects = False
        b.Post("btnSearchBox", "boxSearchBox", "blue shoes")
        Assert.Contains("search.aspx?Keyword=blue+shoes", b.Url)
    End Sub

    <Fact>
    Public Sub ClosedStoreSendsStorePagesToClosedPage()
        ' SetStoreSetting also restarts the site, so the store is already closed when default.aspx
        ' is requested. Finally reopens the store even when an assert fails, and the last assert
        ' uses a fresh browser to confirm that the reopen worked.
        Try
            TestSite.SetStoreSetting("StoreClosed", "1")
            Dim b As New Browser
            b.Get("default.aspx")
            Assert.EndsWith("closed.aspx", b.Url)
            Assert.Contains("closed for maintenance", b.Html)
        Finally
            TestSite.SetStoreSetting("StoreClosed", "0")
        End Try
        Assert.Contains("Welcome to our store", New Browser().Get("default.aspx"))
    End Sub

    <Fact>
    Public Sub SetupPageTestsCreatesChecksAndSavesTheDatabase()
        Dim b As New Browser
        Assert.Contains("Connection String Found. Test Passed.", b.Get("ConfigureDefault.aspx"))
        Assert.Contains("No Connection String was Found", b.Post("Button1", "ConnectionStringField", ""))
        ' This string is well formed but has a wrong password, so it gets past the empty check
        ' that catches the previous post and fails only at the test connection.
        Assert.Contains("the test connection to the database failed", b.Post("Button1", "ConnectionStringField", "server=localhost;database=store;uid=store;pwd=wrong;"))
        ' Drops any leftover database so that Button2 has to create store_setup from nothing.
        TestSite.Execute(TestSite.ServerConnection, "DROP DATABASE IF EXISTS store_setup")
        Try
            b.Get("ConfigureDefault.aspx")
            b.FollowRedirects = False
            ' Button2 builds a database from the server fields and redirects back to the setup
            ' page. It also rewrites web.config (checked below), which restarts the site, so the
            ' test must call WaitForSite before requesting again.
            b.Post("Button2", "SQLServerName", "localhost", "SQLDatabaseName", "store_setup", "SQLUsername", "store", "SQLPassword", "store")
            Assert.EndsWith("ConfigureDefault.aspx", b.Url)
            TestSite.WaitForSite()
            b.FollowRedirects = True
            b.Get("ConfigureDefault.aspx")
            Assert.Contains("database=store_setup;", IO.File.ReadAllText(IO.Path.Combine(TestSite.SrcPath, "web.config")))
            Assert.Contains("Tables Found!", b.Post("Button3"))
            Assert.Contains("Stored Procedures Found!", b.Post("Button4"))
            Assert.Contains("Data Created", b.Post("Button8"))
        Finally
            ' Loads a fresh form, writes the store connection back through Button1, waits out the
            ' restart this causes and drops the setup database. The assert after Finally confirms
            ' that web.config names database store again.
            b.Get("ConfigureDefault.aspx")
            b.FollowRedirects = False
            b.Post("Button1", "ConnectionStringField", TestSite.StoreConnection)
            TestSite.WaitForSite()
            TestSite.Execute(TestSite.ServerConnection, "DROP DATABASE IF EXISTS store_setup")
        End Try
        Assert.Contains("database=store;", IO.File.ReadAllText(IO.Path.Combine(TestSite.SrcPath, "web.config")))
    End Sub

    <Fact>
    Public Sub UnconfiguredStoreLeadsToTheSetupPage()
        Dim config As String = IO.Path.Combine(TestSite.SrcPath, "web.config")
        Dim original As String = IO.File.ReadAllText(config)
        Try
            IO.File.WriteAllText(config, original.Replace(TestSite.StoreConnection, ""))
            Dim b As New Browser With {.FollowRedirects = False}
            ' The restart after the web.config edit comes at an unknown moment, so this polls once
            ' a second, up to 60 times, until default.aspx redirects to NotConfigured.aspx. The
            ' assert after the loop fails if that never happens.
            For i As Integer = 1 To 60
                Threading.Thread.Sleep(1000)
                b.Get("default.aspx")
                If b.Url.EndsWith("NotConfigured.aspx") Then Exit For
            Next
            Assert.EndsWith("NotConfigured.aspx", b.Url)
            b.FollowRedirects = True
            b.Get("ConfigureDefault.aspx")
            Assert.Contains("No Connection String was Found", b.Html)
            b.FollowRedirects = False
            b.Post("Button1", "ConnectionStringField", TestSite.StoreConnection)
            Assert.EndsWith("ConfigureDefault.aspx", b.Url)
        Finally
            ' Writes the saved text back only when the Button1 post did not already restore the
            ' connection string, so a successful save is not overwritten. Either way, WaitForSite
            ' then waits for the restart.
            If Not IO.File.ReadAllText(config).Contains(TestSite.StoreConnection) Then IO.File.WriteAllText(config, original)
        End Try
        TestSite.WaitForSite()
        Assert.Contains("Welcome to our store", New Browser().Get("default.aspx"))
    End Sub

End Class
