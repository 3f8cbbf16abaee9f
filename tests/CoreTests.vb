Imports TorriTra.IXNOTRO.Core
Imports BVSoftware.SQLUtilities

''' <summary>
''' Rules of the core that the store's jobs rest on, run against the test database.
''' </summary>
Public Class CoreTests

    <Fact>
    Public Sub SettingsRoundTripThroughTheDatabase()
        TestSite.UseTestDatabase()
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
        WebAppSettings.StoreClosed = False
    End Sub

    <Fact>
    Public Sub SqlFilesSplitIntoBatchesOnGoLinesOnly()
        Dim sql As String = "CREATE TABLE a (x INT);" & vbCrLf & "GO" & vbCrLf & "INSERT INTO a VALUES (1);" & vbLf & "SELECT 'GOOD' AS GOAL;" & vbLf & "  go  " & vbLf & vbLf & "GO" & vbLf
        Assert.Equal(New String() {"CREATE TABLE a (x INT);", "INSERT INTO a VALUES (1);" & vbLf & "SELECT 'GOOD' AS GOAL;"}, SQLCreator.SplitBatches(sql))
    End Sub

    <Fact>
    Public Sub SqlCreatorReportsFailuresInsteadOfThrowing()
        TestSite.UseTestDatabase()
        Dim creator As New SQLCreator With {.ConnectionString = TestSite.TestConnection}
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "SELECT 1" & vbLf & "GO" & vbLf & "SELECT * FROM no_such_table" & vbLf & "GO")
        Assert.False(creator.RunSQLBatch(file))
        Assert.False(creator.RunSQLBatch(file & ".missing"))
        Assert.False(creator.CreateDatabase("store_test"))
        Assert.False(creator.DoesTableExist("no_such_table"))
        Assert.True(creator.DoesObjectExist("bvc_WishList_i"))
        Assert.False(creator.DoesObjectExist("no_such_proc"))
        creator.ConnectionString = "server=localhost;database=store_test;uid=store;pwd=wrong;"
        Assert.False(creator.TestConnectionString())
        IO.File.Delete(file)
    End Sub

End Class
