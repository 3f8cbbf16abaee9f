Imports MySqlConnector

Namespace BVSoftware.SQLUtilities

    ''' <summary>
    ''' Sets up the store's database: tests a connection string, creates a database, runs a SQL
    ''' file batch by batch and looks for tables and procedures.
    ''' </summary>
    Public Class SQLCreator

        ''' <summary>
        ''' The string starts empty, and every method opens its own connection from it, so set it
        ''' before calling any of them.
        ''' </summary>
        Private _ConnectionString As String = ""

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        Public Function TestConnectionString() As Boolean
            Try
                ' Opening and closing a connection is the whole test. Any failure, such as a wrong
                ' password or an unreachable server, gives False, and the exception is dropped.
                Using cn As New MySqlConnection(_ConnectionString)
                    cn.Open()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' False when the server can't be reached or the database already exists.
        ''' </summary>
        Public Function CreateDatabase(ByVal databaseName As String) As Boolean
            ' A backtick in the name is doubled so the name stays one quoted identifier. For
            ' example, a`b becomes `a``b`.
            Return RunBatches(New String() {"CREATE DATABASE `" & databaseName.Replace("`", "``") & "` CHARACTER SET utf8mb4"})
        End Function

        ''' <summary>
        ''' Runs a SQL file whose batches are separated by lines holding only GO.
        ''' </summary>
        Public Function RunSQLBatch(ByVal sqlFilePath As String) As Boolean
            Try
                ' A missing or unreadable file also returns False, because the read happens inside
                ' the Try.
                Return RunBatches(SplitBatches(System.IO.File.ReadAllText(sqlFilePath)))
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function SplitBatches(ByVal sql As String) As String()
            Dim batches As New System.Collections.Generic.List(Of String)
            Dim current As New System.Text.StringBuilder
            ' Carriage returns are removed first, so both kinds of line ending split the same way.
            ' GO is matched after trimming and without regard to case, so " go " also ends a
            ' batch.
            For Each line As String In sql.Replace(vbCr, "").Split(ChrW(10))
                If line.Trim.ToUpperInvariant = "GO" Then
                    ' Empty batches, such as the text between two GO lines in a row, are skipped.
                    If current.ToString.Trim.Length > 0 Then batches.Add(current.ToString.Trim)
                    current.Length = 0
                Else
                    current.Append(line).Append(vbLf)
                End If
            Next
            ' Text after the last GO, or a whole file with no GO, becomes the final batch. For
            ' example, "A\nGO\nB" gives {"A", "B"}.
            If current.ToString.Trim.Length > 0 Then batches.Add(current.ToString.Trim)
            Return batches.ToArray
        End Function

        Private Function RunBatches(ByVal batches() As String) As Boolean
            Try
                ' All batches share one connection and run in order. The first failing batch ends
                ' the run with False, and the batches before it stay applied, since no transaction
                ' is opened here.
                Using cn As New MySqlConnection(_ConnectionString)
                    cn.Open()
                    For Each batch As String In batches
                        Using cmd As New MySqlCommand(batch, cn)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
                Return True
            Catch ex As Exception
                ' Only the exception message is written to the trace output.
                System.Diagnostics.Trace.WriteLine(ex.Message)
                Return False
            End Try
        End Function

        Public Function DoesTableExist(ByVal tableName As String) As Boolean
            ' DATABASE() limits the lookup to the connection's current database, and the name is
            ' passed as a parameter.
            Return CountOf("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @name", tableName) > 0
        End Function

        ''' <summary>
        ''' Looks for a table, view, procedure or function of that name.
        ''' </summary>
        Public Function DoesObjectExist(ByVal objectName As String) As Boolean
            ' Tables and views both appear in information_schema.TABLES, and procedures and
            ' functions appear in ROUTINES, so the two counts cover all four kinds.
            Return DoesTableExist(objectName) OrElse CountOf("SELECT COUNT(*) FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE() AND ROUTINE_NAME = @name", objectName) > 0
        End Function

        Private Function CountOf(ByVal sql As String, ByVal name As String) As Integer
            Try
                Using cn As New MySqlConnection(_ConnectionString)
                    cn.Open()
                    Using cmd As New MySqlCommand(sql, cn)
                        cmd.Parameters.AddWithValue("@name", name)
                        Return CInt(cmd.ExecuteScalar())
                    End Using
                End Using
            Catch ex As Exception
                ' Any error, including a failed connection, returns 0, which the callers above
                ' read as "not found".
                Return 0
            End Try
        End Function

    End Class

End Namespace
