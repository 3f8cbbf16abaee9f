Imports MySqlConnector

Namespace TorriTra.IXNOTRO.DataLayer

    ''' <summary>
    ''' Runs the store's SQL against the database named by the ConnectionString app setting. Values
    ''' go in as parameters @p0, @p1, ... in the order they are passed.
    ''' </summary>
    Public Class Db

        Private Shared _ConnectionString As String = Nothing

        ''' <summary>
        ''' The store's connection string; read from web.config until something sets it.
        ''' </summary>
        Public Shared Property ConnectionString() As String
            Get
                If _ConnectionString Is Nothing Then
                    Return System.Configuration.ConfigurationManager.AppSettings("ConnectionString") & ""
                End If
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        Public Shared Function Open() As MySqlConnection
            Dim cn As New MySqlConnection(ConnectionString)
            cn.Open()
            Return cn
        End Function

        Private Shared Function MakeCommand(ByVal cn As MySqlConnection, ByVal sql As String, ByVal args() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, cn)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(args(i) Is Nothing, DBNull.Value, args(i)))
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Using cn As MySqlConnection = Open()
                Dim dt As New DataTable()
                Using da As New MySqlDataAdapter(MakeCommand(cn, sql, args))
                    da.Fill(dt)
                End Using
                Return dt
            End Using
        End Function

        ''' <summary>
        ''' Puts the table in a DataSet of its own, so that callers can pass on table.DataSet.
        ''' </summary>
        Public Shared Function InDataSet(ByVal dt As DataTable) As DataTable
            Dim ds As New DataSet()
            ds.Tables.Add(dt)
            Return dt
        End Function

        ''' <summary>
        ''' The first row of the query, or Nothing when it returns none.
        ''' </summary>
        Public Shared Function GetRow(ByVal sql As String, ByVal ParamArray args() As Object) As DataRow
            Dim dt As DataTable = GetTable(sql, args)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Public Shared Function Execute(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Using cn As MySqlConnection = Open()
                Return MakeCommand(cn, sql, args).ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
            Using cn As MySqlConnection = Open()
                Dim o As Object = MakeCommand(cn, sql, args).ExecuteScalar()
                If o Is DBNull.Value Then Return Nothing
                Return o
            End Using
        End Function

        ''' <summary>
        ''' Runs an INSERT and returns the new row's auto-increment id.
        ''' </summary>
        Public Shared Function Insert(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Using cn As MySqlConnection = Open()
                Dim cmd As MySqlCommand = MakeCommand(cn, sql, args)
                cmd.ExecuteNonQuery()
                Return CInt(cmd.LastInsertedId)
            End Using
        End Function

    End Class

End Namespace
