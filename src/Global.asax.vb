' Hosts the web application's lifecycle handlers. Startup checks the configured connection string
' and loads WebAppSettings. Each request then takes its culture from those settings, and any
' request whose path is not in canonical form is refused. Each request also queues background
' maintenance on the thread pool unless this instance's flag shows a run in progress. The nested
' CleanUp worker raises CleanUpEnded when it finishes, and the handler clears that flag.
Option Explicit On 

Imports System
Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports System.Configuration
Imports BVSoftware.SQLUtilities
Imports TorriTra.IXNOTRO.Core

Public Class [Global]
    Inherits System.Web.HttpApplication

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Component Designer Generated Code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    Public Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Dim connectionString As String = ConfigurationSettings.AppSettings("ConnectionString")
        ' A missing or blank setting sends the visitor to NotConfigured.aspx, and settings are
        ' never loaded.
        If connectionString Is Nothing OrElse connectionString.Trim.Length < 1 Then
            HttpContext.Current.Response.Redirect("NotConfigured.aspx")
        Else
            Dim s As New SQLCreator
            s.ConnectionString = connectionString
            ' A connection string that fails the live test also redirects to the setup page.
            If Not s.TestConnectionString Then HttpContext.Current.Response.Redirect("NotConfigured.aspx")
            s = Nothing

            Try
                'Initializing WebAppSettings
                WebAppSettings.Load()
            Catch ex As Exception
                ' A failure to load settings is written into the response and the trace rather
                ' than rethrown.
                HttpContext.Current.Response.Write("Error While Initializing Application:")
                HttpContext.Current.Response.Write(ex.Message)
                HttpContext.Current.Trace.Warn(ex.Message)
            End Try
        End If

    End Sub

    Public Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(WebAppSettings.SiteCultureCode)
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CreateSpecificCulture(WebAppSettings.SiteCultureCode)
        ' Or evaluates both tests. A backslash in the URL path, or a physical path that
        ' GetFullPath would rewrite (for example one holding .. segments), is answered with a 404.
        If Request.Path.IndexOf(ChrW(92)) >= 0 Or System.IO.Path.GetFullPath(Request.PhysicalPath) <> Request.PhysicalPath Then
            Throw New HttpException(404, "Not Found")
        End If
        ' The flag is set before queuing, so further requests on this instance skip queuing until
        ' _cleanUp_CleanUpEnded clears it.
        If Not _runningCleanUp Then
            _runningCleanUp = True
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf _cleanUp.DoCleanUp)
        End If
    End Sub

    Public Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        Dim lastError As Exception = Server.GetLastError
    End Sub

    Public Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private WithEvents _cleanUp As New CleanUp

    Private _runningCleanUp As Boolean = False
    Public Class CleanUp
        Public Event CleanUpEnded(ByVal sender As Object, ByVal e As EventArgs)

        Sub New()
        End Sub

        ''' <summary>
        ''' The last-run time is stamped before the work starts, so a pass that fails is not retried
        ''' until the next interval. For example, a last run on the 1st with a 7-day interval runs
        ''' again only after the 8th.
        ''' </summary>
        Sub DoCleanUp(ByVal stateInfo As Object)
            Try
                'Get the Date The Cleanup was Last Run
                'Add the Cleanup Interval Days to it
                'If Now is Greater Than the Next Run Date
                'Delete All Unpurchased Carts Older Than X Days
                Try
                    Dim dateLastRun As Date = WebAppSettings.CleanUpLastRun
                    Dim dateNextRun As Date = dateLastRun.AddDays(WebAppSettings.CleanUpIntervalDays)
                    If Now > dateNextRun Then
                        WebAppSettings.CleanUpLastRun = Now
                        OrderServices.OrderCleanUp.CleanUpCarts()
                        OrderServices.OrderCleanUp.CleanUpCreditCardNumbers()
                    End If
                Catch ex As Exception
                    EventLog.LogEvent(ex)
                End Try
                ' This separate Try lets the low-stock check run even when cart cleanup failed. A
                ' blank email address turns the check off, and its interval is counted in hours.
                Try
                    Dim inventoryLowAlertsEmail As String = WebAppSettings.InventoryLowEmail
                    If inventoryLowAlertsEmail.Trim.Length > 0 Then
                        Dim dateLastRun As Date = WebAppSettings.InventoryLowLastRun
                        Dim dateNextRun As Date = dateLastRun.AddHours(WebAppSettings.InventoryLowHours)
                        If Now > dateNextRun Then
                            WebAppSettings.InventoryLowLastRun = Now
                            CatalogServices.ProductInventory.EmailLowStockReport(inventoryLowAlertsEmail)
                        End If
                    End If
                Catch ex As Exception
                    EventLog.LogEvent(ex)
                End Try

            Catch ex As Exception
                EventLog.LogEvent(ex)
            Finally
                ' The event is raised in Finally, so the running flag is reset even after an
                ' error.
                RaiseEvent CleanUpEnded(Me, EventArgs.Empty)
            End Try
        End Sub
    End Class
    Private Sub _cleanUp_CleanUpEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cleanUp.CleanUpEnded
        _runningCleanUp = False
    End Sub
End Class
