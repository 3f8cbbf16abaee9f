' Stand-in for PayPal's IPN check (https://www.paypal.com/cgi-bin/webscr), which paypal.aspx posts
' each payment notice back to, with cmd=_notify-validate added, to learn whether PayPal sent it. A
' BILLING STAND-IN: it answers INVALID (not verified, so the store records no payment) unless a
' test has armed it for the notice's transaction. Served on this machine from stubs/services/ (see
' scripts/apache-services.conf; stubs/services/web.config maps the path webscr to
' PayPalIpnHandler and the path PayPalIpnArm to PayPalIpnArmHandler); the store reaches it through
' its web.config (system.net/webRequestModules sends the HTTPS address as plain HTTP,
' system.net/defaultProxy takes that here).
'
' Arming, for tests only (no page of the store, start script or default does it): a test posts
' txn_id=<the transaction id of the notice it will send> to http://127.0.0.1:8081/PayPalIpnArm.
' The next check of a notice with that txn_id is answered VERIFIED, once; every other check is
' answered INVALID. Armed transactions are kept in App_Data/paypal-ipn-armed.txt, and every
' check is recorded in App_Data/paypal-ipn-checks.txt.
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Web

Namespace StandIns

    ''' <summary>
    ''' Answers an IPN check with VERIFIED when it carries cmd=_notify-validate and a txn_id that a
    ''' test armed (which disarms it), otherwise with INVALID.
    ''' </summary>
    Public Class PayPalIpnHandler
        Implements IHttpHandler

        Friend Shared ReadOnly FileLock As New Object()

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim body As String
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                body = reader.ReadToEnd()
            End Using
            Dim form As NameValueCollection = HttpUtility.ParseQueryString(body)
            Dim txnId As String = form("txn_id") & ""

            Dim answer As String = "INVALID"
            SyncLock FileLock
                If form("cmd") = "_notify-validate" AndAlso txnId.Length > 0 Then
                    Dim armed As List(Of String) = ReadArmed(context)
                    If armed.Remove(txnId) Then
                        WriteArmed(context, armed)
                        answer = "VERIFIED"
                    End If
                End If
                File.AppendAllText(context.Server.MapPath("~/App_Data/paypal-ipn-checks.txt"), _
                    "time: " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & vbLf & _
                    "txn_id: " & txnId & vbLf & _
                    "answer: " & answer & vbLf & _
                    "request: " & body & vbLf & vbLf)
            End SyncLock

            context.Response.ContentType = "text/plain"
            context.Response.Write(answer)
        End Sub

        Friend Shared Function ReadArmed(ByVal context As HttpContext) As List(Of String)
            Dim path As String = context.Server.MapPath("~/App_Data/paypal-ipn-armed.txt")
            Dim armed As New List(Of String)
            If File.Exists(path) Then
                For Each line As String In File.ReadAllLines(path)
                    If line.Trim().Length > 0 Then armed.Add(line.Trim())
                Next
            End If
            Return armed
        End Function

        Friend Shared Sub WriteArmed(ByVal context As HttpContext, ByVal armed As List(Of String))
            File.WriteAllLines(context.Server.MapPath("~/App_Data/paypal-ipn-armed.txt"), armed.ToArray())
        End Sub

    End Class

    ''' <summary>
    ''' A test's call: arms the IPN stand-in to answer VERIFIED, once, for the notice with the
    ''' posted (or query string) txn_id. Answers "ARMED txn_id", or an error without a txn_id.
    ''' </summary>
    Public Class PayPalIpnArmHandler
        Implements IHttpHandler

        Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim txnId As String = (context.Request.Params("txn_id") & "").Trim()
            context.Response.ContentType = "text/plain"
            If txnId.Length = 0 Then
                context.Response.StatusCode = 400
                context.Response.Write("txn_id is required")
                Return
            End If
            SyncLock PayPalIpnHandler.FileLock
                Dim armed As List(Of String) = PayPalIpnHandler.ReadArmed(context)
                If Not armed.Contains(txnId) Then armed.Add(txnId)
                PayPalIpnHandler.WriteArmed(context, armed)
            End SyncLock
            context.Response.Write("ARMED " & txnId)
        End Sub

    End Class

End Namespace
