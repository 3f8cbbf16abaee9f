Imports MySqlConnector

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Where the tests find the repository, the running store's database and a fresh test database
''' built from src/bvsql through the store's own SQLCreator.
''' </summary>
Public Class TestSite

    Public Const ServerConnection As String = "server=localhost;uid=store;pwd=store;"
    Public Const StoreConnection As String = "server=localhost;database=store;uid=store;pwd=store;"
    Public Const TestConnection As String = ServerConnection & "database=store_test;"
    Private Shared _testDatabaseReady As Boolean = False

    Public Shared ReadOnly Property SrcPath() As String
        Get
            Dim d As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until IO.Directory.Exists(IO.Path.Combine(d, "src", "bvsql"))
                d = IO.Path.GetDirectoryName(d.TrimEnd(IO.Path.DirectorySeparatorChar))
            Loop
            Return IO.Path.Combine(d, "src")
        End Get
    End Property

    Public Shared Sub Execute(ByVal connection As String, ByVal sql As String, ByVal ParamArray args() As Object)
        Using cn As New MySqlConnection(connection)
            cn.Open()
            Dim cmd As New MySqlCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Scalar(ByVal connection As String, ByVal sql As String) As String
        Using cn As New MySqlConnection(connection)
            cn.Open()
            Return CStr(New MySqlCommand(sql, cn).ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Points the core at store_test, made anew once per run from the store's SQL files.
    ''' </summary>
    Public Shared Sub UseTestDatabase()
        If Not _testDatabaseReady Then
            Execute(ServerConnection, "DROP DATABASE IF EXISTS store_test")
            Dim creator As New BVSoftware.SQLUtilities.SQLCreator
            creator.ConnectionString = ServerConnection
            Assert.True(creator.CreateDatabase("store_test"))
            creator.ConnectionString = TestConnection
            For Each f As String In New String() {"CreateTables", "CreateProcs", "Populate"}
                Assert.True(creator.RunSQLBatch(IO.Path.Combine(SrcPath, "bvsql", f & ".sql")), f)
            Next
            _testDatabaseReady = True
        End If
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestConnection
        TorriTra.IXNOTRO.Core.WebAppSettings.Load()
    End Sub

    ''' <summary>
    ''' Writes a setting of the running store and restarts the site so that it loads it.
    ''' </summary>
    Public Shared Sub SetStoreSetting(ByVal name As String, ByVal value As String)
        Execute(StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p1 WHERE SettingName = @p0", name, value)
        RestartSite()
    End Sub

    Public Shared Sub RestartSite()
        IO.File.SetLastWriteTime(IO.Path.Combine(SrcPath, "web.config"), DateTime.Now)
        WaitForSite()
    End Sub

    ' Waits until the site, restarting after a change of web.config, serves pages again. The old
    ' application may answer for a few seconds before it shuts down, hence the first wait.
    Public Shared Sub WaitForSite()
        Threading.Thread.Sleep(6000)
        For i As Integer = 1 To 60
            Try
                If New Browser().Get("NotConfigured.aspx").Contains("ConfigureDefault.aspx") Then Return
            Catch ex As Net.WebException
            End Try
            Threading.Thread.Sleep(1000)
        Next
    End Sub

End Class
