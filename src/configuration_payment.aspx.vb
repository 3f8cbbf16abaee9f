' Lets an administrator view and change the store's payment settings: which payment methods are
' enabled, each method's description and instructions, PayPal details, whether to charge at
' checkout, whether CVV is required and which card types are active. On the first request,
' Page_Load copies WebAppSettings values into the controls and binds the card list from
' Payment.PaymentCards, ticking the cards whose rows are marked active. Saving runs the other way,
' writing card flags back through PaymentCards and the other controls back into WebAppSettings.
' The saveFailed field lets the processor-selection button learn whether SaveSettings succeeded
' before it navigates away.
Option Explicit On 

Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.WebControls

Public Class configuration_payment
	Inherits BaseAdminPage

#Region "Controls"

	Protected WithEvents lstCards As CheckBoxList
	Protected WithEvents btnCancel As ImageButton
	Protected WithEvents ChargeAtCheckout As RadioButtonList
	Protected WithEvents btnSave As ImageButton
	Protected WithEvents PayPalUsername As TextBox
	Protected WithEvents chkEmail As CheckBox
	Protected WithEvents InstructionsFax As TextBox
	Protected WithEvents DescriptionFax As TextBox
	Protected WithEvents chkFax As CheckBox
	Protected WithEvents InstructionsTelephone As TextBox
	Protected WithEvents DescriptionTelephone As TextBox
	Protected WithEvents chkTelephone As CheckBox
	Protected WithEvents PayPalItemDescription As TextBox
	Protected WithEvents chkCreditCardAllowed As CheckBox
	Protected WithEvents chkPayPalAllowed As CheckBox
	Protected WithEvents MetaDescriptionControl As MetaTag
	Protected WithEvents MetaKeywordsControl As MetaTag
	Protected WithEvents DescriptionPayPal As TextBox
	Protected WithEvents InstructionsPaypal As TextBox
	Protected WithEvents chkPurchaseOrder As CheckBox
	Protected WithEvents DescriptionPurchaseOrder As TextBox
	Protected WithEvents InstructionsPurchaseOrder As TextBox
	Protected WithEvents InstructionsEmail As TextBox
	Protected WithEvents DescriptionEmail As TextBox
	Protected WithEvents chkCheck As CheckBox
	Protected WithEvents DescriptionCheck As TextBox
	Protected WithEvents InstructionsCheck As TextBox
	Protected WithEvents InstructionsCreditCard As TextBox
	Protected WithEvents btnSelectCCProcessor As ImageButton
	Protected WithEvents msg As WebPageMessage
	Protected WithEvents chkRequireCVV As CheckBox
	Protected WithEvents PayPalCurrencyCodeField As SelectDropDownList

#End Region

#Region "Web Form Designer Generated Code"

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Security Check
		SOLNOROStore.CheckThisPage(Security.RolePermission.CanManageSettings)
		' Both permission checks run on every request, including postbacks, before any control is
		' filled or read.
		SOLNOROStore.CheckThisPage(Security.RolePermission.CanManageSales)


		If Not Page.IsPostBack = True Then
			' Common admin page setup
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If

		' Loading only on the first request matters because click handlers run after Load.
		' Refilling the controls on a postback would replace the posted edits with the stored
		' values before SaveSettings reads them.
		If Not Page.IsPostBack = True Then
			'call the methods to load the stuff here when not in postback
			PopulatePaymentStuff()
			PopulateChargeOptions()  'populate the drop down with the options for the charge at
			PopulateCards()
			' PopulateCards has already called SetActiveCards, so this repeats the same
			' selections. Selecting an item twice leaves the same result.
			SetActiveCards()
		End If
	End Sub

	Public Sub PopulatePaymentStuff()
		Try

			chkCreditCardAllowed.Checked = WebAppSettings.PaymentEnabledCreditCard
			chkPayPalAllowed.Checked = WebAppSettings.PaymentEnabledPayPal
			chkPurchaseOrder.Checked = WebAppSettings.PaymentEnabledPurchaseOrder
			chkTelephone.Checked = WebAppSettings.PaymentEnabledTelephone
			chkEmail.Checked = WebAppSettings.PaymentEnabledEmail
			chkFax.Checked = WebAppSettings.PaymentEnabledFax
			chkCheck.Checked = WebAppSettings.PaymentEnabledCheck

			PayPalUsername.Text = WebAppSettings.PayPalUsername
			PayPalItemDescription.Text = WebAppSettings.PayPalItemDescription

			DescriptionCheck.Text = WebAppSettings.PaymentDescriptionCheck
			DescriptionEmail.Text = WebAppSettings.PaymentDescriptionEmail
			DescriptionFax.Text = WebAppSettings.PaymentDescriptionFax
			DescriptionPayPal.Text = WebAppSettings.PaymentDescriptionPayPal
			DescriptionPurchaseOrder.Text = WebAppSettings.PaymentDescriptionPurchaseOrder
			DescriptionTelephone.Text = WebAppSettings.PaymentDescriptionTelephone

			InstructionsCheck.Text = WebAppSettings.PaymentInstructionsCheck
			InstructionsCreditCard.Text = WebAppSettings.PaymentInstructionsCreditCard
			InstructionsEmail.Text = WebAppSettings.PaymentInstructionsEmail
			InstructionsFax.Text = WebAppSettings.PaymentInstructionsFax
			InstructionsPaypal.Text = WebAppSettings.PaymentInstructionsPayPal
			InstructionsPurchaseOrder.Text = WebAppSettings.PaymentInstructionsPurchaseOrder
			InstructionsTelephone.Text = WebAppSettings.PaymentInstructionsTelephone

			PayPalCurrencyCodeField.SelectByValue(WebAppSettings.PayPalCurrencyCode)
		Catch exc As Exception
			' An exception stops the remaining assignments. Controls after the failing line keep
			' their markup defaults, and the error is shown in msg.
			msg.ShowException(exc)
		End Try
	End Sub

	Public Sub PopulateChargeOptions()
		'Radio buttons don't appear to populate at run time so you have to 
		' set the selection of the dropdownbox here at run time
		ChargeAtCheckout.ClearSelection()
		' ClearSelection runs first, so only items that match stay selected. Each item's Value
		' must be text CBool accepts, such as "True" or "False". For example, with the setting
		' True, the item whose Value is "True" is selected. A value CBool cannot convert throws,
		' and this method has no Try block.
		For Each itm As ListItem In ChargeAtCheckout.Items
			If CBool(itm.Value) = WebAppSettings.ChargeAtCheckout Then
				itm.Selected = True
			End If
		Next

		chkRequireCVV.Checked = WebAppSettings.RequireCvv
	End Sub

	''' <summary>
	''' Leaves the page without saving, so any edits made on it are dropped.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		Response.Redirect("admindefault.aspx")
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
		SaveSettings()
	End Sub

	''' <summary>
	''' The page object is rebuilt on each request, so this starts False every time. Only
	''' SaveSettings sets it, and only when an exception is caught.
	''' </summary>
	Private saveFailed As Boolean = False

	Private Sub SaveSettings()
		'call the save stuff methods here

		msg.Clear()

		Dim PayCards As Payment.PaymentCards

		Try

			'NEW DB METHOD


			PayCards = New Payment.PaymentCards

			Dim lstCard As New ListItem
			' Each item's Value is the card id bound in PopulateCards. Every card is written as
			' "1" or "0", the same flag that SetActiveCards later compares against "1".
			For Each lstCard In lstCards.Items

				If lstCard.Selected Then
					PayCards.UpdateMethod(lstCard.Value, "1")
				Else
					PayCards.UpdateMethod(lstCard.Value, "0")
				End If

			Next

			WebAppSettings.RequireCvv = chkRequireCVV.Checked

			PayCards = Nothing
			lstCard = Nothing

			' If no radio item is selected, SelectedValue is empty and CBool throws. The catch
			' below then reports the error, but the card flags and RequireCvv written above stay
			' saved while the later settings do not.
			WebAppSettings.ChargeAtCheckout = CBool(ChargeAtCheckout.SelectedValue)

			WebAppSettings.PayPalUsername = PayPalUsername.Text
			WebAppSettings.PayPalItemDescription = PayPalItemDescription.Text

			'payment options
			WebAppSettings.PaymentEnabledCheck = chkCheck.Checked
			WebAppSettings.PaymentEnabledCreditCard = chkCreditCardAllowed.Checked
			WebAppSettings.PaymentEnabledEmail = chkEmail.Checked
			WebAppSettings.PaymentEnabledFax = chkFax.Checked
			WebAppSettings.PaymentEnabledPayPal = chkPayPalAllowed.Checked
			WebAppSettings.PaymentEnabledPurchaseOrder = chkPurchaseOrder.Checked
			WebAppSettings.PaymentEnabledTelephone = chkTelephone.Checked

			' Descriptions and instructions are trimmed before storing, while the PayPal username
			' and item description above are stored as typed.
			WebAppSettings.PaymentDescriptionCheck = DescriptionCheck.Text.Trim
			WebAppSettings.PaymentDescriptionEmail = DescriptionEmail.Text.Trim
			WebAppSettings.PaymentDescriptionFax = DescriptionFax.Text.Trim
			WebAppSettings.PaymentDescriptionPayPal = DescriptionPayPal.Text.Trim
			WebAppSettings.PaymentDescriptionPurchaseOrder = DescriptionPurchaseOrder.Text.Trim
			WebAppSettings.PaymentDescriptionTelephone = DescriptionTelephone.Text.Trim

			WebAppSettings.PaymentInstructionsCheck = InstructionsCheck.Text.Trim
			WebAppSettings.PaymentInstructionsCreditCard = InstructionsCreditCard.Text.Trim
			WebAppSettings.PaymentInstructionsEmail = InstructionsEmail.Text.Trim
			WebAppSettings.PaymentInstructionsFax = InstructionsFax.Text.Trim
			WebAppSettings.PaymentInstructionsPayPal = InstructionsPaypal.Text.Trim
			WebAppSettings.PaymentInstructionsPurchaseOrder = InstructionsPurchaseOrder.Text.Trim
			WebAppSettings.PaymentInstructionsTelephone = InstructionsTelephone.Text.Trim

			WebAppSettings.PayPalCurrencyCode = PayPalCurrencyCodeField.SelectedValue
			' This is reached only if every write above succeeded.
			msg.ShowOK("Changes Saved")
		Catch exc As Exception
			' Let the customer know we goofed
			saveFailed = True
			msg.ShowException(exc)
		End Try
	End Sub

	Public Sub PopulateCards()
		Dim PayCards As New Payment.PaymentCards

		' The table must have "name" and "id" columns. The name is shown to the user and the id
		' becomes each item's Value, which SaveSettings and SetActiveCards rely on.
		lstCards.DataSource = PayCards.ToDataTable
		lstCards.DataTextField = "name"
		lstCards.DataValueField = "id"

		lstCards.DataBind()

		' The list must be bound before this call, because SetActiveCards looks items up by id in
		' lstCards.Items.
		SetActiveCards()

		PayCards = Nothing
	End Sub

	Public Sub SetActiveCards()
		'this routine turns on the cards that are currently marked active
		'in the payment cards table

		Dim dt As New DataTable
		Dim lstCard As New ListItem
		Dim Cards As New Payment.PaymentCards

		' This reads a fresh table instead of reusing the one bound in PopulateCards.
		dt = Cards.ToDataTable()

		If dt.Rows.Count > 0 Then
			For i As Integer = 0 To dt.Rows.Count - 1
				' Only rows whose "active" value equals "1" are selected. Other values leave the
				' item as it is, and it stays unselected after a fresh bind.
				If dt.Rows(i)("active") = "1" Then
					' FindByValue returns Nothing when no list item has this id. The next line
					' then needs the list to have been bound from the same card data.
					lstCard = lstCards.Items.FindByValue(CStr(dt.Rows(i)("id")))
					lstCard.Selected = True
				End If
			Next
		End If

		Cards = Nothing
		lstCard = Nothing
		dt = Nothing

	End Sub

	Private Sub btnSelectCCProcessor_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectCCProcessor.Click
		' Saving first keeps the edits made here when leaving for the processor page. The redirect
		' is skipped if the save fails, so the error shown by SaveSettings stays on screen.
		SaveSettings()
		If saveFailed Then
			Return
		End If
		' This is reached only when SaveSettings caught no exception during this request.
		Response.Redirect("configuration_Payment_methods.aspx")
	End Sub

End Class
