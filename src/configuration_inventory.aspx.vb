' Lets an administrator view and change the inventory settings held in WebAppSettings and send the
' low-stock report on demand. On first load the form is filled from the stored settings. Save
' writes the form back into those settings. Send Now mails the report to whatever address is
' currently typed in the field.
Imports TorriTra.IXNOTRO.Core
Imports System.Web.UI

Public Class configuration_inventory
	Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
	Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
	Protected WithEvents lblCleanUp As System.Web.UI.WebControls.Label
	Protected WithEvents Requiredfieldvalidator8 As System.Web.UI.WebControls.RequiredFieldValidator
	Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
	Protected WithEvents InventoryLowHoursField As System.Web.UI.WebControls.TextBox
	Protected WithEvents InventoryLowEmailField As System.Web.UI.WebControls.TextBox
	Protected WithEvents btnSendNow As System.Web.UI.WebControls.ImageButton
	Protected WithEvents chkDisableInventory As System.Web.UI.WebControls.CheckBox
	Protected WithEvents chkDisableStrictInventory As System.Web.UI.WebControls.CheckBox

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Both permission checks run on every request, postbacks included, before any setting is
		' read or written.
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.LoadSettings)
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SaveSettings)

		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If

		' Fields are filled only on the first request, so on a postback the values the user typed
		' survive for Save to read.
		If Not Page.IsPostBack Then
			' Init form fields on the page
			Try
				InventoryLowEmailField.Text = WebAppSettings.InventoryLowEmail
				InventoryLowHoursField.Text = CStr(WebAppSettings.InventoryLowHours)
				chkDisableInventory.Checked = WebAppSettings.DisableInventory
				chkDisableStrictInventory.Checked = WebAppSettings.DisableStrictInventory
				' The timestamp appears in the default ToString form of InventoryLowLastRun.
				lblCleanUp.Text = "Low stock report last sent at " & _
				  TorriTra.IXNOTRO.Core.WebAppSettings.InventoryLowLastRun.ToString
			Catch ex As Exception
				' Read failures are shown on the page only; unlike Save, they are not written to
				' the event log.
				msg.ShowException(ex)
			End Try
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		' Cancel writes nothing, so unsaved edits are dropped.
		Response.Redirect("configuration_display.aspx")
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
		msg.Clear()
		Try
			' Save the form fields to the store settings
			WebAppSettings.InventoryLowHours = Integer.Parse(InventoryLowHoursField.Text)
			WebAppSettings.InventoryLowEmail = InventoryLowEmailField.Text.Trim
			WebAppSettings.DisableInventory = chkDisableInventory.Checked
			WebAppSettings.DisableStrictInventory = chkDisableStrictInventory.Checked
			msg.ShowOK("Changes Saved")
		Catch ex As Exception
			msg.ShowException(ex)
			TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
		End Try
	End Sub

	Private Sub btnSendNow_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSendNow.Click
		msg.Clear()
		' The text is not trimmed here, so an entry of only spaces passes this check.
		If InventoryLowEmailField.Text.Length > 0 Then
			' The address comes from the field, not the saved setting, so an unsaved address is
			' used; the returned Boolean picks the message.
			If CatalogServices.ProductInventory.EmailLowStockReport(InventoryLowEmailField.Text) Then
				msg.ShowOK("Report sent!")
			Else
				msg.ShowWarning("Report failed to send.")
			End If
		Else
			msg.ShowWarning("You must enter an email address to send the report!")
		End If
	End Sub

End Class
