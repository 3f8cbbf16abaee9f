' Lets an administrator view and edit the order receipt e-mail sent to admins: its format, sender,
' subject, body, item-list text and download-list text. The page runs two permission checks on
' every request. On the first request it fills the fields from two stores: app settings for the
' format, sender and subject, and content policies for the three text blocks. Save writes the same
' values back to those stores, and Cancel leaves the page.
Option Strict On
Option Explicit On

Imports System.Web.UI
Imports TorriTra.IXNOTRO.Core

Public Class configuration_messages_adminorderreceipt
	Inherits BaseAdminPage

	Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary

	Protected WithEvents valPasswordEmail As System.Web.UI.WebControls.RequiredFieldValidator

	Protected WithEvents valPasswordSubject As System.Web.UI.WebControls.RequiredFieldValidator

	Protected WithEvents valPasswordMessage As System.Web.UI.WebControls.RequiredFieldValidator

	Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton

	Protected WithEvents FormatField As System.Web.UI.WebControls.RadioButtonList

	Protected WithEvents FromField As System.Web.UI.WebControls.TextBox

	Protected WithEvents SubjectField As System.Web.UI.WebControls.TextBox

	Protected WithEvents Requiredfieldvalidator1 As System.Web.UI.WebControls.RequiredFieldValidator

	Protected WithEvents Requiredfieldvalidator2 As System.Web.UI.WebControls.RequiredFieldValidator

	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

	Protected WithEvents ItemField As System.Web.UI.WebControls.TextBox

	Protected WithEvents DownloadField As System.Web.UI.WebControls.TextBox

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

	Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

	Protected WithEvents BodyField As System.Web.UI.WebControls.TextBox

	Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Both checks run on postbacks too, before any field is read or saved.
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SF_AllowConfigurationMessageChanges)
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SF_AdminPages)

		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If

		' The fields fill only on the first request, so on a postback they keep what the user
		' typed and the save handler reads those edits.
		If Page.IsPostBack = False Then
			Try
				' The list position carries the meaning here: item 1 stands for HTML and item 0
				' for the other format, so reordering the list items would change which format
				' appears selected.
				If WebAppSettings.AdminOrderReceiptInHtml Then
					FormatField.ClearSelection()
					FormatField.Items(1).Selected = True
				Else
					FormatField.ClearSelection()
					FormatField.Items(0).Selected = True
				End If
				BodyField.Text = TorriTra.IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.AdminOrderReceiptMessage)
				FromField.Text = WebAppSettings.AdminOrderReceiptFrom
				SubjectField.Text = WebAppSettings.AdminOrderReceiptSubject
				ItemField.Text = TorriTra.IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.AdminOrderItemList)
				DownloadField.Text = TorriTra.IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.AdminOrderDownloadList)

			Catch ex As Exception
				' A failure part way through leaves the fields loaded before it filled and the
				' rest empty.
				msg.ShowException(ex)
			End Try
		End If

	End Sub

	Sub btnCancel_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
		' Passing True ends the current response, so no further page processing runs after the
		' redirect.
		Response.Redirect("content_messages.aspx", True)
	End Sub

	Sub btnSave_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)

		' Clears any earlier message so only this save's outcome shows.
		msg.Clear()

		' If a required field validator fails, nothing is saved.
		If Page.IsValid Then

			Try

				' CType turns "True" or "False" into a Boolean. An empty or other value throws
				' here, before any write, so the catch below runs and nothing is saved.
				WebAppSettings.AdminOrderReceiptInHtml = CType(FormatField.SelectedValue, Boolean)
				' The writes run one after another and are not grouped, so if a later write fails,
				' the earlier ones stay saved.
				TorriTra.IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.AdminOrderReceiptMessage, BodyField.Text)
				WebAppSettings.AdminOrderReceiptFrom = FromField.Text
				WebAppSettings.AdminOrderReceiptSubject = SubjectField.Text
				TorriTra.IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.AdminOrderDownloadList, DownloadField.Text)
				TorriTra.IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.AdminOrderItemList, ItemField.Text)

				msg.ShowOK("Changes Saved")
			Catch ex As Exception
				' Save errors are shown and logged, while load errors are only shown.
				msg.ShowException(ex)
				TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
			End Try

		End If

	End Sub

End Class
