Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The store's own log of errors and notable events, kept in bvc_EventLog and shown by the
    ''' admin event viewer. Logging never throws.
    ''' </summary>
    Public Class EventLog

        ''' <summary>
        ''' Logs an exception as its source, then its message and stack trace joined by a line
        ''' break, through the two-string overload; a null exception logs nothing.
        ''' </summary>
        Public Shared Sub LogEvent(ByVal ex As Exception)
            If ex Is Nothing Then Return
            LogEvent(ex.Source & "", ex.Message & vbCrLf & ex.StackTrace)
        End Sub

        Public Shared Sub LogEvent(ByVal source As String, ByVal message As String)
            Try
                Db.Execute("INSERT INTO bvc_EventLog (EventTime, Source, Message) VALUES (@p0, @p1, @p2)", DateTime.Now, source, message)
            Catch ex As Exception
                ' When the insert itself fails, the event goes to the trace listeners instead, so
                ' callers such as GetImageInformation's catch never get a second exception.
                System.Diagnostics.Trace.WriteLine(source & ": " & message)
            End Try
        End Sub

        Public Shared Function GetEvents() As DataTable
            ' Newest first; the ID breaks ties between events logged at the same time.
            Return Db.GetTable("SELECT ID, EventTime, Source, Message FROM bvc_EventLog ORDER BY EventTime DESC, ID DESC")
        End Function

        Public Shared Sub DeleteEvent(ByVal id As String)
            Db.Execute("DELETE FROM bvc_EventLog WHERE ID = @p0", id)
        End Sub

        Public Shared Sub ClearAllEvents()
            Db.Execute("DELETE FROM bvc_EventLog")
        End Sub

    End Class

End Namespace
