' Admin page for editing one affiliate record. On the first request, Page_Load puts the
' query-string id into ViewState and LoadInfo fills the form from the stored affiliate. On Save,
' btnSave_Click reloads that affiliate by the same ViewState id, copies the form values onto it
' and calls Update. The style sheet is held only in lblStyleSheet: the theme selector and clear
' button change that label, and it is written to the record only when Save runs.
Option Explicit On

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.Security

Public Class Users_Affiliates_Edit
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

    Protected WithEvents EditButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblLink As System.Web.UI.WebControls.Label
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lstCommissionType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents DisplayNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents CommissionAmountField As System.Web.UI.WebControls.TextBox
    Protected WithEvents ReferralDaysField As System.Web.UI.WebControls.TextBox
    Protected WithEvents TaxIDField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DriversLicenseNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents WebSiteURLField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblStyleSheet As System.Web.UI.WebControls.Label
    Protected WithEvents AddressControl1 As AddressControl
    Protected WithEvents btnClearStyleSheet As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lblStyleSheetMessage As System.Web.UI.WebControls.Label
    Protected WithEvents trAffiliateTheme As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trAffiliateThemePicker As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents StyleSheetSelector1 As StyleSheetSelector

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(RolePermission.AccessToUsers)
        ' Both permissions are checked on every request, postbacks included, before any form work
        ' is done.
        SOLNOROStore.CheckThisPage(RolePermission.UsersAddEditDelete)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The id is kept in ViewState so that LoadInfo and btnSave_Click read the same value.
            ' If the id is absent, the stored Nothing converts to 0 in the Integer casts.
            ViewState.Item("EditID") = Request.Params.Item("id")
            LoadInfo()
        End If
    End Sub

    Private Sub LoadInfo()

        Dim loInfo As TorriTra.IXNOTRO.Core.Contacts.Affiliate
        ' When no affiliate is found, the page shows an error and leaves every field unfilled.
        loInfo = ContactServices.Affiliates.GetAffiliate(CType(ViewState.Item("EditID"), Integer))
        If loInfo IsNot Nothing Then
            DisplayNameField.Text = loInfo.DisplayName
            ' The list items use the enum's integer value as a string, so the enum is cast to
            ' Integer and then to String to match them.
            lstCommissionType.SelectByValue(CStr(CType(loInfo.CommissionType, Integer)))
            CommissionAmountField.Text = CStr(loInfo.CommissionAmount)
            ReferralDaysField.Text = CStr(loInfo.ReferralDays)
            TaxIDField.Text = loInfo.TaxID
            DriversLicenseNumberField.Text = loInfo.DriversLicenseNumber
            WebSiteURLField.Text = loInfo.WebSiteURL
            AddressControl1.LoadFromAddress(loInfo.Address)
            AddressControl1.ShowMiddleInitial = True
            AddressControl1.ShowCompanyName = True
            AddressControl1.ShowPhoneNumber = True
            AddressControl1.ShowFaxNumber = True
            AddressControl1.ShowWebSiteURL = False
            ' The link is HTML-encoded so the label shows it as literal text.
            lblLink.Text = Server.HtmlEncode(ContactServices.Affiliates.GetDefaultLink(loInfo.ID))

            If WebAppSettings.AllowAffiliateThemes Then
                trAffiliateTheme.Visible = True
                trAffiliateThemePicker.Visible = True
            Else
                trAffiliateTheme.Visible = False
                trAffiliateThemePicker.Visible = False
            End If

            lblStyleSheet.Text = loInfo.StyleSheet
            ' With an empty style sheet, the page shows the message and hides the clear button.
            ' Whenever the label changes, btnClearStyleSheet_Click and
            ' StyleSheetSelector1_ThemeChanged switch these two controls the same way.
            If loInfo.StyleSheet = "" Then
                lblStyleSheetMessage.Visible = True
                btnClearStyleSheet.Visible = False
            Else
                lblStyleSheetMessage.Visible = False
                btnClearStyleSheet.Visible = True
            End If

        Else
            msg.ShowError("Couldn't Load Affiliate ID " & ViewState.Item("EditID"))
        End If
        loInfo = Nothing

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_affiliates.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        'Set Values back to object
        If AddressControl1.Validate Then
            Dim loInfo As TorriTra.IXNOTRO.Core.Contacts.Affiliate
            ' The affiliate is fetched again from the store, so properties this form doesn't edit
            ' keep their stored values. Failed number or enum conversions below are caught and
            ' shown through msg.
            loInfo = ContactServices.Affiliates.GetAffiliate(CType(ViewState.Item("EditID"), Integer))
            Try
                If loInfo IsNot Nothing Then
                    loInfo.DisplayName = DisplayNameField.Text
                    loInfo.CommissionAmount = CType(CommissionAmountField.Text, Decimal)
                    loInfo.ReferralDays = CType(ReferralDaysField.Text, Integer)
                    loInfo.CommissionType = CType(CType(lstCommissionType.SelectedValue, Integer), AffiliateCommissionType)
                    loInfo.TaxID = TaxIDField.Text.Trim
                    loInfo.DriversLicenseNumber = DriversLicenseNumberField.Text.Trim
                    loInfo.WebSiteURL = WebSiteURLField.Text.Trim
                    ' The value saved is whatever the label holds now, after any theme change or
                    ' clear made since the page loaded.
                    loInfo.StyleSheet = lblStyleSheet.Text.Trim

                    ' GetAsAddress returns a new address object, so the existing address ID is
                    ' saved first and copied back. Update then gets the affiliate's current
                    ' address ID rather than the one the control's object carries.
                    Dim liKeepID As Integer = loInfo.Address.ID
                    loInfo.Address = AddressControl1.GetAsAddress
                    loInfo.Address.ID = liKeepID

                    ' The page redirects only when Update reports success. Otherwise it stays on
                    ' the form with the entered values.
                    If ContactServices.Affiliates.Update(loInfo) Then
                        Response.Redirect("people_affiliates.aspx")
                    Else
                        msg.ShowError("Error while updating affiliate!")
                    End If
                Else
                    msg.ShowError("Couldn't load affiliate for update!")
                End If
            Catch ex As Exception
                msg.ShowException(ex)
            End Try
            loInfo = Nothing
        End If
    End Sub

    Private Sub StyleSheetSelector1_ThemeChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles StyleSheetSelector1.ThemeChanged
        ' The chosen sheet is read from the session entry and the entry is then cleared, so a
        ' stale value is not carried into a later theme change.
        lblStyleSheet.Text = CType(Session("AffiliateStyleSheet"), String)
        Session("AffiliateStyleSheet") = Nothing

        lblStyleSheetMessage.Visible = False
        btnClearStyleSheet.Visible = True
    End Sub

    Private Sub btnClearStyleSheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearStyleSheet.Click
        ' Clearing only empties the label. The stored affiliate keeps its style sheet until Save
        ' writes the empty value.
        lblStyleSheet.Text = ""

        lblStyleSheetMessage.Visible = True
        btnClearStyleSheet.Visible = False
    End Sub

End Class
