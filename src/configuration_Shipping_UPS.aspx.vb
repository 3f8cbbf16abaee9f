' Admin page for UPS shipping settings: it copies stored WebAppSettings values into the form on
' the first request and writes the edited values back when Save is clicked. Page_Load calls
' CheckThisPage for two permissions on every request before anything else. It then fills the
' controls only on a non-postback, so btnSave_Click reads what the user entered rather than
' reloaded values. Cancel and License leave the page by redirect without saving.
Imports TorriTra.IXNOTRO.Core

Public Class configuration_shipping_UPS
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnUPSLicense As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblUPSLicense As System.Web.UI.WebControls.Label
    Protected WithEvents lblUPSUsername As System.Web.UI.WebControls.Label
    Protected WithEvents lblUPSPassword As System.Web.UI.WebControls.Label
    Protected WithEvents inURL_UPS As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents AccountNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DefaultPackagingField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents DefaultServiceField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents DefaultPaymentField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents DefaultAccountNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents lstUPSRatePickupType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents chkUPSRatesResidential As System.Web.UI.WebControls.CheckBox
    Protected WithEvents lstUPSRatePackageType As TorriTra.WebControls.SelectDropDownList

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
        ' Both checks run on postbacks too, so they come before any Save or redirect handler can
        ' act.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.Administration)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ShippingProviders)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If


        ' On a postback Page_Load runs before btnSave_Click, so refilling the controls here would
        ' overwrite the user's edits with the stored values before they were saved.
        If Not Page.IsPostBack Then
            Try
                inURL_UPS.Text = WebAppSettings.ShipUrlUps
                lblUPSUsername.Text = WebAppSettings.ShippingUpsUsername
                ' Username and password only go into labels, so this page shows them but
                ' btnSave_Click never writes them back.
                lblUPSPassword.Text = WebAppSettings.ShippingUpsPassword
                lblUPSLicense.Text = WebAppSettings.ShippingUpsLicense
                AccountNumberField.Text = WebAppSettings.ShippingUpsAccountNumber
                ' Only an empty license counts as unregistered; any non-empty value, even one
                ' character, shows the registered message.
                If lblUPSLicense.Text.Length < 1 Then
                    lblStatus.Text = "Please apply for a license with UPS"
                Else
                    lblStatus.Text = "You are already registered with UPS"
                End If

                DefaultAccountNumberField.Text = WebAppSettings.ShippingUpsDefaultAccountNumber
                ' Stored integers are matched by their string form, so a stored 2 selects the list
                ' item whose value is "2".
                DefaultPackagingField.SelectByValue(CStr(WebAppSettings.ShippingUpsDefaultPackaging))
                DefaultPaymentField.SelectByValue(CStr(WebAppSettings.ShippingUpsDefaultPaymentMethod))
                DefaultServiceField.SelectByValue(CStr(WebAppSettings.ShippingUpsDefaultService))
                ' These rate settings are enums, so they are turned into their integer value
                ' first, to match the numeric item values.
                lstUPSRatePickupType.SelectByValue(Convert.ToInt32(WebAppSettings.UpsRatesPickupType).ToString())
                chkUPSRatesResidential.Checked = WebAppSettings.UpsRatesResidential
                lstUPSRatePackageType.SelectByValue(Convert.ToInt32(WebAppSettings.UpsRatesPackageType).ToString())
            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_shipping.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click

        ' Clearing first stops an earlier message from staying next to this save's result.
        msg.Clear()

        ' Settings are assigned one at a time. If a later conversion fails, the earlier
        ' assignments stay in place, the rest are skipped, and the error replaces "Changes Saved".
        Try
            WebAppSettings.ShipUrlUps = inURL_UPS.Text
            WebAppSettings.ShippingUpsAccountNumber = AccountNumberField.Text
            WebAppSettings.ShippingUpsDefaultAccountNumber = DefaultAccountNumberField.Text
            ' CInt throws on an empty or non-numeric selected value, which lands in the Catch
            ' below.
            WebAppSettings.ShippingUpsDefaultPackaging = CInt(DefaultPackagingField.SelectedValue)
            WebAppSettings.ShippingUpsDefaultPaymentMethod = CInt(DefaultPaymentField.SelectedValue)
            WebAppSettings.ShippingUpsDefaultService = CInt(DefaultServiceField.SelectedValue)
            ' The integer is cast straight to the enum, and CType does not reject values that have
            ' no named member.
            WebAppSettings.UpsRatesPickupType = CType(Convert.ToInt32(lstUPSRatePickupType.SelectedValue), TorriTra.IXNOTRO.Core.Shipping.UPS.OnlineTools.PickupType)
            WebAppSettings.UpsRatesResidential = chkUPSRatesResidential.Checked
            WebAppSettings.UpsRatesPackageType = CType(Convert.ToInt32(lstUPSRatePackageType.SelectedValue), BVSoftware.UPS.OnlineTools.PackagingType)
            msg.ShowOK("Changes Saved")
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

    Private Sub btnUPSLicense_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUPSLicense.Click
        ' Passing True ends the current response once the redirect is issued.
        Response.Redirect("Configuration_Shipping_UPS_License.aspx", True)
    End Sub
End Class
