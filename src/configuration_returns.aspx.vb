Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.UIControls
Imports BVSoftware

Partial Class configuration_returns
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.Shipping)
        SOLNOROStore.CheckThisPage(Security.RolePermission.SiteConfig)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            Try
                'Return Form Settings
                chkReturnFormAllowed.Checked = WebAppSettings.ReturnFormAllowed
                ReturnFormEmailField.Text = WebAppSettings.ReturnFormEmail

            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_display.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        Try
            ' Return Form Settings
            WebAppSettings.ReturnFormAllowed = chkReturnFormAllowed.Checked
            WebAppSettings.ReturnFormEmail = ReturnFormEmailField.Text.Trim
            msg.ShowOK("Changes Saved!")
        Catch ex As Exception
            msg.ShowException(ex)
            EventLog.LogEvent(ex)
        End Try
    End Sub

End Class
