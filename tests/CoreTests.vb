Imports TorriTra.IXNOTRO.Core
Imports BVSoftware.SQLUtilities

''' <summary>
''' Rules of the core that the store's jobs rest on, run against the test database.
''' </summary>
Public Class CoreTests

    <Fact>
    Public Sub SettingsRoundTripThroughTheDatabase()
        TestSite.UseTestDatabase()
        ' The setters cover a string, a boolean, an integer, a decimal and a date, and each must
        ' be written to the database.
        WebAppSettings.SiteName = "Round Trip Store"
        WebAppSettings.StoreClosed = True
        WebAppSettings.MenuMaxTabs = 5
        WebAppSettings.HandlingFee = 2.5D
        WebAppSettings.CleanUpLastRun = New Date(2026, 1, 2, 3, 4, 5)
        TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_WebAppSetting SET SettingValue = 'Changed Behind' WHERE SettingName = 'Copyright'")
        WebAppSettings.Load()
        Assert.Equal("Round Trip Store", WebAppSettings.SiteName)
        Assert.True(WebAppSettings.StoreClosed)
        Assert.Equal(5, WebAppSettings.MenuMaxTabs)
        Assert.Equal(2.5D, WebAppSettings.HandlingFee)
        Assert.Equal(New Date(2026, 1, 2, 3, 4, 5), WebAppSettings.CleanUpLastRun)
        Assert.Equal("Changed Behind", WebAppSettings.Copyright)
        ' Put back so later tests on the test database see an open store.
        WebAppSettings.StoreClosed = False
    End Sub

    <Fact>
    Public Sub ANewStoreHasAForgotPasswordSenderAndTheCarriersTrackingAddresses()
        TestSite.UseTestDatabase()
        Assert.Contains("@", WebAppSettings.ForgotPasswordMailFrom)
        For Each url As String In New String() {WebAppSettings.ShipUrlUsps, WebAppSettings.ShipUrlFedEx, WebAppSettings.ShipUrlUps}
            Assert.StartsWith("https://", url)
            Assert.EndsWith("=", url)
        Next
    End Sub

    <Fact>
    Public Sub SqlFilesSplitIntoBatchesOnGoLinesOnly()
        ' Only a line that is just GO, in any case and with spaces around it, splits a batch; GOOD
        ' and GOAL inside a line do not. The empty batch between the two final GO lines is
        ' dropped, both line endings are handled, and the second batch keeps its inner line break.
        Dim sql As String = "CREATE TABLE a (x INT);" & vbCrLf & "GO" & vbCrLf & "INSERT INTO a VALUES (1);" & vbLf & "SELECT 'GOOD' AS GOAL;" & vbLf & "  go  " & vbLf & vbLf & "GO" & vbLf
        Assert.Equal(New String() {"CREATE TABLE a (x INT);", "INSERT INTO a VALUES (1);" & vbLf & "SELECT 'GOOD' AS GOAL;"}, SQLCreator.SplitBatches(sql))
    End Sub

    <Fact>
    Public Sub SqlCreatorReportsFailuresInsteadOfThrowing()
        TestSite.UseTestDatabase()
        Dim creator As New SQLCreator With {.ConnectionString = TestSite.TestConnection}
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "SELECT 1" & vbLf & "GO" & vbLf & "SELECT * FROM no_such_table" & vbLf & "GO")
        ' The second batch fails, so RunSQLBatch returns False instead of throwing.
        Assert.False(creator.RunSQLBatch(file))
        ' A file that does not exist also gives False.
        Assert.False(creator.RunSQLBatch(file & ".missing"))
        Assert.False(creator.CreateDatabase("store_test"))
        Assert.False(creator.DoesTableExist("no_such_table"))
        Assert.True(creator.DoesObjectExist("bvc_WishList_i"))
        Assert.False(creator.DoesObjectExist("no_such_proc"))
        creator.ConnectionString = "server=localhost;database=store_test;uid=store;pwd=wrong;"
        ' A wrong password makes the connection test return False.
        Assert.False(creator.TestConnectionString())
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub AuthenticationRejectsUnknownUsersBlankAndWrongPasswords()
        TestSite.UseTestDatabase()
        ' An unknown user name and a blank password each throw, with different statuses.
        Dim ex As Membership.BVMembershipUserException = Assert.Throws(Of Membership.BVMembershipUserException)(Function() MembershipServices.AuthenticateUser("nobody@store.example", "password"))
        Assert.Equal(Membership.CreateUserStatus.InvalidUserName, ex.Status)
        ex = Assert.Throws(Of Membership.BVMembershipUserException)(Function() MembershipServices.AuthenticateUser("admin@store.example", ""))
        Assert.Equal(Membership.CreateUserStatus.InvalidPassword, ex.Status)
        ' A password that differs only in case returns False without throwing.
        Assert.False(MembershipServices.AuthenticateUser("admin@store.example", "Password"))
        ' The token request for the same wrong password is marked as rejected.
        Assert.True(MembershipServices.GenerateAuthenticationToken("admin@store.example", "Password").TokenRejected)
        Assert.True(MembershipServices.AuthenticateUser("admin@store.example", "password"))
    End Sub

    <Fact>
    Public Sub UsersMustHoldEveryPermissionAskedFor()
        TestSite.UseTestDatabase()
        MembershipServices.CreateUser("packer@store.example", "packing")
        SecurityServices.Roles.CreateRole("Packers")
        SecurityServices.Roles.AddPermissionsToRole(New Security.RolePermission() {Security.RolePermission.ProductManager}, "Packers")
        SecurityServices.Roles.AddUserToRole("packer@store.example", "Packers")
        Assert.True(SecurityServices.Roles.UserHasPermissions("packer@store.example", Security.RolePermission.ProductManager))
        ' The user holds ProductManager but not SiteManager, so asking for both gives False.
        Assert.False(SecurityServices.Roles.UserHasPermissions("packer@store.example", Security.RolePermission.ProductManager, Security.RolePermission.SiteManager))
        SecurityServices.Roles.RemoveUserFromRole("packer@store.example", "Packers")
        ' Leaving the role takes its permission away.
        Assert.False(SecurityServices.Roles.UserHasPermissions("packer@store.example", Security.RolePermission.ProductManager))
        ' The admin holds both permissions, so asking for both gives True.
        Assert.True(SecurityServices.Roles.UserHasPermissions("admin@store.example", Security.RolePermission.ProductManager, Security.RolePermission.SiteManager))
        SecurityServices.Roles.DeleteRole("Packers")
        MembershipServices.DeleteUser("packer@store.example")
    End Sub

End Class
