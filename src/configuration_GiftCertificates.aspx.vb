Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports TorriTra.WebControls
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Partial Class configuration_GiftCertificates
    Inherits BaseAdminPage


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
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


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Core.Security.RolePermission.SystemSetup)
        ' Both checks run, so the page needs system setup and gift certificate rights.
        SOLNOROStore.CheckThisPage(Core.Security.RolePermission.AllowManageGiftCertificates)

        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = Core.WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = Core.WebAppSettings.MetaDescription
        End If

        ' Loaded only on the first request, so a postback keeps the user's edits for btnSave_Click
        ' to read.
        If Not Page.IsPostBack Then
            Try
                Me.chkAllowGiftCertificates.Checked = Core.WebAppSettings.GiftCertificatesAllowed
                Me.MinimumAmountField.Text = CStr(Core.WebAppSettings.GiftCertificatesMinimum)
                Me.MaximumAmountField.Text = CStr(Core.WebAppSettings.GiftCertificatesMaximum)
            Catch ex As Exception
                Me.msg.ShowException(ex)
            End Try
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_display.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clears earlier messages so only this save's result shows.
        Me.msg.Clear()
        Try
            Core.WebAppSettings.GiftCertificatesAllowed = Me.chkAllowGiftCertificates.Checked
            Core.WebAppSettings.GiftCertificatesMaximum = Decimal.Parse(Me.MaximumAmountField.Text)
            ' Settings are written one at a time. If the minimum fails to parse, the allowed flag
            ' and maximum are already stored. Empty or non-numeric text throws and is caught
            ' below.
            Core.WebAppSettings.GiftCertificatesMinimum = Decimal.Parse(Me.MinimumAmountField.Text)

            Me.msg.ShowOK("Changes Saved")
        Catch ex As Exception
            Me.msg.ShowException(ex)
            Core.EventLog.LogEvent(ex)
        End Try
    End Sub

End Class
