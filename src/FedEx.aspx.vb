' Admin page for the FedEx shipping settings kept in WebAppSettings. On first load it copies the
' stored account, meter, service URL, drop-off type, residential flag and ship URL into the form
' fields. Save writes the fields back and reports the outcome through the msg control. Cancel
' returns to the shipping configuration page without saving. Both permission checks run on every
' request before any setting is read or written.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security

Public Class configuration_shipping_FedEx
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents inURL_FedEx As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lstFedExDropOffType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents chkFedExAlwaysUseResidential As System.Web.UI.WebControls.CheckBox
    Protected WithEvents FedExMeterNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents FedExAccountNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents FedExServiceURLField As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These checks run on postbacks too, so the save handler is never reached without passing
        ' them first.
        SOLNOROStore.CheckThisPage(RolePermission.SystemInfo)
        SOLNOROStore.CheckThisPage(RolePermission.Shipping_Configuration)

        If (Not Page.IsPostBack) Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' Fields are filled only on the first load, so on a postback the values the user typed are
        ' still there when btnSave_Click reads them.
        If (Not Page.IsPostBack) Then
            Try

                FedExAccountNumberField.Text = WebAppSettings.FedExAccountNumber
                FedExMeterNumberField.Text = WebAppSettings.FedExMeterNumber
                FedExServiceURLField.Text = WebAppSettings.FedExServiceURL
                lstFedExDropOffType.SelectByValue(WebAppSettings.FedExDropOffType)
                chkFedExAlwaysUseResidential.Checked = WebAppSettings.FedExAlwaysUseResidential
                inURL_FedEx.Text = WebAppSettings.ShipUrlFedEx
            Catch ex As Exception
                ' Assignments run in order, so fields after the one that failed keep their default
                ' values.
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_shipping.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clears the message from any earlier save so only this attempt's result is shown.
        msg.Clear()
        Try

            ' Settings are written one at a time. If one assignment throws, the earlier ones stay
            ' saved and "Changes Saved" is not shown.
            WebAppSettings.FedExAccountNumber = FedExAccountNumberField.Text.Trim
            WebAppSettings.FedExAlwaysUseResidential = chkFedExAlwaysUseResidential.Checked
            WebAppSettings.FedExDropOffType = lstFedExDropOffType.SelectedValue
            WebAppSettings.FedExMeterNumber = FedExMeterNumberField.Text.Trim
            WebAppSettings.FedExServiceURL = FedExServiceURLField.Text.Trim
            ' Unlike the other text fields, this value is stored as typed, without trimming.
            WebAppSettings.ShipUrlFedEx = inURL_FedEx.Text
            msg.ShowOK("Changes Saved")
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

End Class
