' Shows every application setting in a grid beside the value the running application currently
' reports for it, and lets an admin set the web-farm settings-service flag. Page_Load runs on
' every request: it checks two permissions and fills the meta tags and checkbox on first load
' only, then rebuilds the grid from ToDataTable each time. Button click handlers run after
' Page_Load, so on a postback the grid shows the state from before the click's save or reload.
Imports System.Web

Public Class configuration_appsettings
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Variables"
    Protected WithEvents lblTitle As System.Web.UI.WebControls.Label
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run before any data is read, so the page requires both the admin
        ' panel permission and the application settings permission.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminPanel)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.WebAppSettings)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            LoadFarmSettings()
        End If

        Dim dt As DataTable = TorriTra.IXNOTRO.Core.WebAppSettings.ToDataTable()

        ' liveValue holds what GetSetting returns now, so each row can be compared with its stored
        ' settingValue.
        dt.Columns.Add("liveValue", System.Type.GetType("System.String"))
        Dim i As Integer
        Dim iLast As Integer
        iLast = dt.Rows.Count - 1
        For i = 0 To iLast
            ' The lookup must run before the name is wrapped in red markup further down, or
            ' GetSetting would be asked for the marked-up name.
            If TorriTra.IXNOTRO.Core.WebAppSettings.GetSetting(dt.Rows(i)("settingName")) <> Nothing Then
                dt.Rows(i)("liveValue") = TorriTra.IXNOTRO.Core.WebAppSettings.GetSetting(dt.Rows(i)("settingName"))
            Else
                dt.Rows(i)("liveValue") = ""
            End If

            ' Rows whose stored and live values differ show their name in red; for example,
            ' settingValue "10" with live value "20" is highlighted. A setting with no live value
            ' is compared against an empty string.
            If dt.Rows(i)("settingValue") <> dt.Rows(i)("liveValue") Then
                dt.Rows(i)("settingName") = "<font color=""red"">" & dt.Rows(i)("settingName") & "</font>"
            End If
        Next

        DataGrid1.DataSource = dt
        DataGrid1.DataBind()
    End Sub

#Region "  Farm Setting Control"

    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkWebFarmUseAppSettingsServices As System.Web.UI.WebControls.CheckBox

    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' Reloads the settings, but this response's grid was already built in Page_Load, so the
        ' reloaded values appear only on the next request.
        TorriTra.IXNOTRO.Core.WebAppSettings.Load()
    End Sub

    Private Sub LoadFarmSettings()
        Try
            ' A failure reading the flag is logged and leaves the checkbox at its markup default.
            chkWebFarmUseAppSettingsServices.Checked = TorriTra.IXNOTRO.Core.WebAppSettings.WebFarmUseApplicationSettingsServices
        Catch ex As Exception
            TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        Try
            TorriTra.IXNOTRO.Core.WebAppSettings.WebFarmUseApplicationSettingsServices = chkWebFarmUseAppSettingsServices.Checked
            Response.Redirect("Configuration_Display.aspx")
        Catch ex As System.Threading.ThreadAbortException
            ' Raised by the redirect when it ends the request; it is rethrown automatically.
        Catch ex As Exception
            TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
    End Sub

#End Region

End Class
