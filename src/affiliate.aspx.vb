Imports System
Imports System.Web
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Administrators use this page to edit the store's affiliate program settings. On a first load,
''' after checking two permissions, it fills the form from WebAppSettings and from two policy
''' descriptions. Save trims the fields and writes them back in order, then reports success or the
''' exception. Cancel leaves for the configuration overview page without saving.
''' </summary>
Public Class configuration_affiliate
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents AffiliateCommissionTypeField As Global.TorriTra.WebControls.SelectDropDownList
    Protected WithEvents AffiliateCommission As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AffiliateReferralDaysField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lstAffiliateConflictMode As Global.TorriTra.WebControls.SelectDropDownList
    Protected WithEvents AffiliateQueryStringNameField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AffiliateIntroductionField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AffiliateTermsField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkAffiliateSignupAllowed As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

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
        ' Both permissions are checked on every request, postbacks included, before any setting is
        ' read or written.
        SOLNOROStore.CheckThisPage(Global.TorriTra.IXNOTRO.Core.Security.RolePermission.accessStoreConfiguration)
        'SUBPERMCHK
        SOLNOROStore.CheckThisPage(Global.TorriTra.IXNOTRO.Core.Security.RolePermission.allowAffiliateProgramConfiguration)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' Fields load only on the first request, because Load runs before the click handlers and
        ' reloading on postback would overwrite the user's edits before btnSave_Click reads them.
        If Not Page.IsPostBack Then
            Try
                AffiliateCommission.Text = WebAppSettings.AffiliateCommission
                AffiliateQueryStringNameField.Text = WebAppSettings.AffiliateQueryStringName
                ' The settings store the commission type and conflict mode as values that convert
                ' to Integer, so the dropdowns are matched by those numbers, and Save converts the
                ' selected value back the same way.
                AffiliateCommissionTypeField.SelectByValue(CType(WebAppSettings.AffiliateCommissionType, Integer))
                AffiliateReferralDaysField.Text = CType(WebAppSettings.AffiliateReferralDays, String)
                lstAffiliateConflictMode.SelectByValue(CType(WebAppSettings.AffiliateConflictResolution, Integer))
                ' The introduction and terms text come from affiliate policy records, not from
                ' WebAppSettings.
                AffiliateIntroductionField.Text = ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.Affiliate)
                AffiliateTermsField.Text = ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.AffiliateTerms)
                chkAffiliateSignupAllowed.Checked = WebAppSettings.AffiliateSignupAllowed
            Catch ex As Exception
                ' If any read fails, the assignments after it are skipped, so those controls keep
                ' their markup defaults.
                msg.ShowException(ex)
                msg.MessageMode = Global.TorriTra.WebControls.WebPageMessageMode.Failure
            End Try
        End If

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Redirecting without saving discards any edits on the form.
        Response.Redirect("configuration_display.aspx")
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click

        ' Clearing first keeps an earlier message from appearing next to this save's result.
        msg.Clear()
        Try
            WebAppSettings.AffiliateCommission = AffiliateCommission.Text.Trim
            ' The conversion throws on text that is not a whole number, such as "abc" or an empty
            ' box, while " 30 " trims to 30. The commission above has already been saved by then,
            ' and nothing after this line is saved.
            WebAppSettings.AffiliateReferralDays = CType(AffiliateReferralDaysField.Text.Trim, Integer)
            WebAppSettings.AffiliateCommissionType = CType(CType(AffiliateCommissionTypeField.SelectedValue, String), Integer)
            WebAppSettings.AffiliateQueryStringName = AffiliateQueryStringNameField.Text.Trim
            WebAppSettings.AffiliateConflictResolution = CType(CType(lstAffiliateConflictMode.SelectedValue, String), Integer)
            WebAppSettings.AffiliateSignupAllowed = chkAffiliateSignupAllowed.Checked
            ' The policy texts are written last, so any failure in the settings above leaves them
            ' unchanged.
            ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.Affiliate, AffiliateIntroductionField.Text.Trim)
            ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.AffiliateTerms, AffiliateTermsField.Text.Trim)
            msg.MessageMode = Global.TorriTra.WebControls.WebPageMessageMode.Success
            msg.Message = "Changes Saved"
        Catch ex As Exception
            msg.ShowException(ex)
            ' Save failures are shown and also logged, while load failures are only shown.
            EventLog.LogEvent(ex)
        End Try

    End Sub
End Class
