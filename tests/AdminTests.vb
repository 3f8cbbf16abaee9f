Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The admin area over HTTP: sign-in and the permission gate, the dashboard, groups, the event
''' viewer and the store's settings pages.
''' </summary>
Public Class AdminTests

    Public Shared Function SignIn(ByVal user As String, ByVal password As String) As Browser
        Dim b As New Browser
        b.Get("BVAdmin/Login.aspx")
        b.Post("btnLogin", "inUsername", user, "inPassword", password)
        Return b
    End Function

    ''' <summary>
    ''' An anonymous browser asking for a settings page is sent to the login page with the page's
    ''' path percent-encoded in ReturnURL. A wrong password leaves it on the login page. Posting the
    ''' right password from that same page then lands on the page first asked for.
    ''' </summary>
    <Fact>
    Public Sub AdminSignInWarnsOnWrongPasswordAndHonoursTheReturnUrl()
        Dim b As New Browser
        b.Get("BVAdmin/Configuration_appsettings.aspx")
        Assert.Contains("BVAdmin/Login.aspx?ReturnURL=%2fBVAdmin%2fConfiguration_appsettings.aspx", b.Url)
        Assert.Contains("Login Failed", b.Post("btnLogin", "inUsername", "admin@store.example", "inPassword", "wrong"))
        b.Post("btnLogin", "inUsername", "admin@store.example", "inPassword", "password")
        Assert.EndsWith("Configuration_appsettings.aspx", b.Url)
    End Sub

    <Fact>
    Public Sub UserWithoutThePermissionIsSentToNoPermission()
        ' Points the in-process service calls (membership, roles, manufacturers) at the same
        ' database the HTTP pages use, so users and roles made here are the ones the site checks.
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        ' Deleting first lets the test start without a clerk account even if an earlier run
        ' stopped before its Finally.
        MembershipServices.DeleteUser("clerk@store.example")
        MembershipServices.CreateUser("clerk@store.example", "clerkpass")
        Try
            ' A user with no role at all is refused the dashboard.
            Dim b As Browser = SignIn("clerk@store.example", "clerkpass")
            b.Get("BVAdmin/admindefault.aspx")
            Assert.EndsWith("nopermission.aspx", b.Url)

            ' Shipping and order rights don't open the product page's content blocks.
            SecurityServices.Roles.CreateRole("Clerks")
            ' The role holds only Shipping and ManageOrders; the assertion below shows these don't
            ' open the product page content.
            SecurityServices.Roles.AddUserToRole("clerk@store.example", "Clerks")
            Dim grant As Security.RolePermission() = {Security.RolePermission.Shipping, Security.RolePermission.ManageOrders}
            SecurityServices.Roles.AddPermissionsToRole(grant, "Clerks")
            b.Get("BVAdmin/content_ProductPage.aspx")
            Assert.EndsWith("nopermission.aspx", b.Url)

            ' Rights withdrawn while a page is open: its save is refused too.
            Dim m As New Contacts.Manufacturer With {.DisplayName = "Clerk Co"}
            ContactServices.Manufacturers.CreateNew(m)
            ' These four rights are enough to load both the card processor page and the
            ' manufacturer edit page below.
            grant = {Security.RolePermission.CatalogAdmin, Security.RolePermission.CanAdministerPeople, Security.RolePermission.CanManageSettings, Security.RolePermission.CCProcessingCanView}
            SecurityServices.Roles.AddPermissionsToRole(grant, "Clerks")
            ' Keeps the processor page's HTML and URL, because the next Get replaces Html and Url,
            ' and Post builds its form from whatever page is current.
            Dim processor As String = b.Get("BVAdmin/configuration_payment_methods_editccprocessor.aspx?componentID=TestCardProcessor"), processorUrl As String = b.Url
            b.Get("BVAdmin/people_Manufacturers_Edit.aspx?editID=" & m.ID)
            ' The rights go while both pages are already loaded, so each save below is made from a
            ' page that was allowed when opened.
            SecurityServices.Roles.RemovePermissionsFromRole(grant, "Clerks")
            b.Post("btnCreateAccount", "CompanyName", "Clerk Renamed")
            Assert.EndsWith("nopermission.aspx", b.Url)
            ' Read back through the service: the name is unchanged, so the refused post saved
            ' nothing.
            Assert.Equal("Clerk Co", ContactServices.Manufacturers.GetManufacturer(m.ID).DisplayName)
            ' Restores the processor page so that Post takes its fields and form action from it.
            b.Html = processor : b.Url = processorUrl
            b.Post("btnSave", "DeclineMessageField", "Clerk message")
            Assert.EndsWith("nopermission.aspx", b.Url)
            ' No component setting holds the posted decline message, so the refused save wrote
            ' nothing.
            Assert.Null(TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_ComponentSetting WHERE SettingValue = 'Clerk message'"))
        Finally
            ' Cleanup runs even when an assertion fails; the LIKE pattern covers both the created
            ' and the attempted manufacturer name.
            MembershipServices.DeleteUser("clerk@store.example")
            SecurityServices.Roles.DeleteRole("Clerks")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Manufacturer WHERE DisplayName LIKE 'Clerk %'")
        End Try
    End Sub

    <Fact>
    Public Sub DashboardListsTheStoresToDosAndHeadlines()
        ' A placed order dated now with PaymentStatus 0, so that today's unpaid-order search below
        ' finds at least one.
        TestSite.Execute(TestSite.StoreConnection, "INSERT INTO bvc_Order (OrderNumber, IsPlaced, OrderDate, LastUpdated, Status, PaymentStatus) VALUES ('T-1', 1, NOW(), NOW(), 1, 0)")
        Try
            Dim html As String = SignIn("admin@store.example", "password").Get("BVAdmin/admindefault.aspx")
            Assert.Contains("Change your username from the default", html)
            ' The store may hold what a user added: the to-dos follow what it has.
            TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
            ' Comparing two booleans keeps the test valid whatever the store holds: the category
            ' to-do must show exactly when no category sits under parent 0.
            Assert.Equal(TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(0).Rows.Count = 0, html.Contains("Add at least 1 category"))
            Assert.Equal(TorriTra.IXNOTRO.Core.CatalogServices.Products.ListAllProducts().Rows.Count = 0, html.Contains("Add at least 1 product"))
            ' The dashboard's link must carry the same count that the service's today-unpaid
            ' search returns.
            Dim unpaid As Integer = TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.OrderManagerSearch2(TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.UnpaidOrders, TorriTra.IXNOTRO.Core.Orders.OrderSearchDateRange.Today).Rows.Count
            Assert.True(unpaid >= 1)
            Assert.Contains("View All " & unpaid & " Unpaid Orders", html)
            Assert.Contains("Welcome to your new store", html)
        Finally
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Order WHERE OrderNumber = 'T-1'")
        End Try
    End Sub

    <Fact>
    Public Sub GroupsAreCreatedEditedAndDeleted()
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        Dim b As Browser = SignIn("admin@store.example", "password")
        b.Get("BVAdmin/people_Roles.aspx")
        ' A name of only spaces is refused.
        Assert.Contains("New role name is required.", b.Post("ImageButton1", "NewGroupName", "   "))
        ' Surrounding spaces are trimmed, so the list shows the bare name.
        Assert.Contains(">Packers</option>", b.Post("ImageButton1", "NewGroupName", " Packers "))
        Try
            b.Post("btnEdit", "lstRoles", "Packers")
            Assert.Contains("people_roles_edit.aspx?rolename=Packers", b.Url)
            ' Finds users by keyword. FieldName then resolves the full name of the first
            ' RowSelector checkbox in the result grid, so AddButton adds that user.
            b.Post("btnFind", "KeywordField", "admin@store")
            b.Post("AddButton", b.FieldName("RowSelector"), "on")
            Assert.Contains(">admin@store.example</option>", b.Html)
            ' Ticking chk2000 and saving grants ProductManager but not SiteManager.
            b.Post("btnSaveChanges", "chk2000", "on")
            Assert.True(SecurityServices.Roles.RoleHasPermission("Packers", Security.RolePermission.ProductManager))
            Assert.False(SecurityServices.Roles.RoleHasPermission("Packers", Security.RolePermission.SiteManager))
            b.Post("btnEdit", "lstRoles", "Packers")
            ' Reopening the role must render the same box as checked; the regex isolates that one
            ' input tag.
            Assert.Contains("checked", Text.RegularExpressions.Regex.Match(b.Html, "<input[^>]*chk2000[^>]*>").Value)
            b.Post("RemoveButton", "MemberList", "admin@store.example")
            Assert.DoesNotContain(">admin@store.example</option>", b.Html)
            b.Post("btnBackToList")
            b.Post("btnDelete", "lstRoles", "Packers")
            Assert.DoesNotContain(">Packers</option>", b.Html)
        Finally
            ' Runs even if an assertion failed before the group was deleted through the page.
            SecurityServices.Roles.DeleteRole("Packers")
        End Try
    End Sub

    <Fact>
    Public Sub EventViewerShowsAFailedLoginAndClearsTheLog()
        ' Only a failure event is wanted from this sign-in, so its Browser is dropped.
        SignIn("admin@store.example", "not the password")
        Dim b As Browser = SignIn("admin@store.example", "password")
        Dim html As String = b.Get("BVAdmin/eventviewer.aspx")
        Assert.Contains("Login Failure", html)
        Assert.Contains("username=admin@store.example", html)
        ' The page returned after clearing no longer shows the failure.
        Assert.DoesNotContain("Login Failure", b.Post("ClearEventsButton"))
    End Sub

    <Fact>
    Public Sub ClosingTheStoreFromTheAdminSendsStorePagesToClosed()
        Dim b As Browser = SignIn("admin@store.example", "password")
        ' The current closed-store text is read first, so Finally can put it back.
        Dim description As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'StoreClosedDescription'")
        Try
            b.Get("BVAdmin/content_storeclosed.aspx")
            b.Post("btnSave", "chkStoreClosed", "on", "DescriptionField", "Back after stocktaking.")
            ' A new Browser carries no admin cookie, so it sees the store as a shopper does.
            Dim shopper As New Browser
            shopper.Get("default.aspx")
            Assert.EndsWith("closed.aspx", shopper.Url)
            Assert.Contains("Back after stocktaking.", shopper.Html)
        Finally
            b.Get("BVAdmin/content_storeclosed.aspx")
            ' Nothing drops chkStoreClosed from the post, as an unticked box would, which reopens
            ' the store with the old text.
            b.Post("btnSave", "chkStoreClosed", Nothing, "DescriptionField", description)
        End Try
        ' Runs only when the test body and Finally succeeded; confirms the store is open again.
        Assert.Contains("Welcome to our store", New Browser().Get("default.aspx"))
    End Sub

    <Fact>
    Public Sub SettingsPagesShowAndSaveWhatTheyShow()
        ' A query prefix; each use appends a quoted setting name.
        Const Setting As String = "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = "
        Dim config As String = IO.Path.Combine(TestSite.SrcPath, "web.config")
        ' The file's text is kept so that Finally can write it back whatever the save changed.
        Dim original As String = IO.File.ReadAllText(config)
        Dim b As Browser = SignIn("admin@store.example", "password")
        Assert.Contains("eventviewer.aspx", b.Get("BVAdmin/Diagnostics.aspx"))
        Assert.Contains("eventviewer.aspx", b.Get("BVAdmin/serverOptions.aspx"))
        Assert.Contains("SiteName", b.Get("BVAdmin/Configuration_appsettings.aspx"))
        ' With redirects off, Post returns after the save request alone, and the database is read
        ' straight after it.
        b.FollowRedirects = False
        b.Post("btnSave", "chkWebFarmUseAppSettingsServices", "on")
        ' The box chkWebFarmUseAppSettingsServices is stored under the longer name
        ' WebFarmUseApplicationSettingsServices, as "1".
        Assert.Equal("1", TestSite.Scalar(TestSite.StoreConnection, Setting & "'WebFarmUseApplicationSettingsServices'"))
        b.FollowRedirects = True
        b.Get("BVAdmin/Configuration_appsettings.aspx")
        Assert.Contains("checked", Text.RegularExpressions.Regex.Match(b.Html, "<input[^>]*chkWebFarmUseAppSettingsServices[^>]*>").Value)
        b.FollowRedirects = False
        ' Nothing leaves the box out of the post, as an unticked box, and the stored value becomes
        ' "0".
        b.Post("btnSave", "chkWebFarmUseAppSettingsServices", Nothing)
        Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, Setting & "'WebFarmUseApplicationSettingsServices'"))
        b.FollowRedirects = True
        Try
            ' Saving web.config restarts the site. Under Mono the restart can end the saving request
            ' with a server error once the values are saved; then the page is saved again.
            Dim saved As String = ""
            ' Each of at most three attempts signs in afresh and waits for the site between tries;
            ' after three misses, the assertion below fails with the last response.
            For attempt As Integer = 1 To 3
                b = SignIn("admin@store.example", "password")
                b.Get("BVAdmin/security.aspx")
                ' The root is posted without a trailing slash; web.config ends up holding it with
                ' one.
                saved = b.Post("btnSave", "chkSSL", "on", "inSiteStandardRoot", "http://127.0.0.1:8080")
                If saved.Contains("Changes Saved") Then Exit For
                TestSite.WaitForSite()
            Next
            Assert.Contains("Changes Saved", saved)
            Assert.Equal("1", TestSite.Scalar(TestSite.StoreConnection, Setting & "'UseSsl'"))
            Assert.Contains("key=""StandardURL"" value=""http://127.0.0.1:8080/""", IO.File.ReadAllText(config))
        Finally
            ' Restores UseSsl and web.config, then waits, because writing web.config restarts the
            ' site.
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = '0' WHERE SettingName = 'UseSsl'")
            IO.File.WriteAllText(config, original)
            TestSite.WaitForSite()
        End Try
    End Sub

End Class
