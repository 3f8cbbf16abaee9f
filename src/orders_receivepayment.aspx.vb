' Serves an administration page for recording payments against one existing order. It shows the
' order's payment totals, payment history, status icons, packages and notes, prefills a payment
' form, and carries out the selected card charge, authorization, post-authorization, refund or
' void, or records a check or other payment by hand. The order ID and return URL persist in view
' state across postbacks, while the loaded order sits in a field that each request rebuilds
' through LoadOrder. On the first request Page_Load fills the lists, reads the query string, loads
' the order and then prefills the form. Later postbacks come from the action list, the submit
' button or the payment list's delete command, and each of these reloads the order so the
' displayed totals match the stored payments.
Imports System
Imports System.Text
Imports System.Web.UI.WebControls

Partial Class orders_receivepayment
	Inherits BaseAdminPage

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	''' <summary>
	''' Order loaded for the current request only. It is not kept in view state, so every postback
	''' path that shows order data calls LoadOrder first, and PopulateForm and the package and
	''' payment data-bound handlers depend on it being set.
	''' </summary>
	Private thisOrder As TorriTra.IXNOTRO.Core.Orders.Order

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
		' CODEGEN: This method call is required by the Web Form Designer
		' Do not modify it using the code editor.
		InitializeComponent()
		' Set during Init, so the base page's RequiresSSLForCC flag is in place before Page_Load
		' runs.
		Me.RequiresSSLForCC = True

	End Sub

	''' <summary>
	''' Backed by view state so the order survives postbacks. It reads 0 when never set, which
	''' LoadOrder treats as no order and ImageButton1_Click treats as a return to the order list.
	''' </summary>
	Public Property OrderID() As Integer
		Get
			If ViewState("OrderID") Is Nothing Then
				Return 0
			Else
				Return CType(ViewState("OrderID"), Integer)
			End If
		End Get
		Set(ByVal Value As Integer)
			ViewState("OrderID") = Value
		End Set
	End Property

	''' <summary>
	''' Empty when unset. Page_Load assigns it only after IsLocalUrl accepts the ReturnURL
	''' parameter.
	''' </summary>
	Public Property RedirectURL() As String
		Get
			If ViewState("RedirectURL") Is Nothing Then
				Return String.Empty
			Else
				Return CType(ViewState("RedirectURL"), String)
			End If
		End Get
		Set(ByVal Value As String)
			ViewState("RedirectURL") = Value
		End Set
	End Property

	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both permissions are checked on every request, postbacks included, before any order data
		' is read.
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdministrationAccess)
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.OrderAccess)
		' First request only. On postbacks the controls keep their posted values, so the form is
		' not prefilled again and the handlers reload the order themselves.
		If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

			' The lists must be filled before PopulateForm, because it selects card type, expiry
			' year and countries by value and would find no items otherwise.
			PopulateCreditCardTypes()
			PopulateCountryLists()
			LoadYears()
			' Comparing with Nothing in VB treats Nothing as an empty string, so a missing or
			' empty id leaves OrderID at 0. A non-numeric id makes CInt throw here, outside any
			' Try.
			If Request.Params("id") <> Nothing Then OrderID = CInt(Request.Params("id"))
			If Request.Params("ReturnURL") <> Nothing AndAlso IsLocalUrl(Request.Params("ReturnURL")) Then
				Me.RedirectURL = Request.Params("ReturnURL")
			End If
			' LoadOrder must run before PopulateForm, which reads thisOrder. ShowCorrectControls
			' runs last because it reads the action that PopulateForm selected.
			LoadOrder()
			PopulateForm()

			ShowCorrectControls()
		End If
		' Evaluated on every request, so the warning row follows the current connection even on
		' postbacks.
		If Not Request.IsSecureConnection Then
			trWarning.Visible = True
		Else
			trWarning.Visible = False
		End If
	End Sub

	''' <summary>
	''' Item values are the integer values of the card type enum. PopulateForm selects the stored
	''' type with SelectByValue(CStr(type)), and ProcessCreditCard converts the selection back with
	''' CInt and CType.
	''' </summary>
	Private Sub PopulateCreditCardTypes()
		CCCardTypeField.Items.Clear()
		CCCardTypeField.Items.Add(New ListItem("Visa", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa)))
		CCCardTypeField.Items.Add(New ListItem("Mastercard", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.Mastercard)))
		CCCardTypeField.Items.Add(New ListItem("Amex", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.Amex)))
		CCCardTypeField.Items.Add(New ListItem("Discover", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover)))
		CCCardTypeField.Items.Add(New ListItem("JCB", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB)))
		CCCardTypeField.Items.Add(New ListItem("Diner's Club", CInt(TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub)))
	End Sub

	''' <summary>
	''' Billing and shipping lists bind the same country data separately, with country codes as
	''' values. PopulateForm selects by stored code and ProcessCreditCard converts the selected code
	''' with GetISOCode. A failure is shown through msg instead of being thrown.
	''' </summary>
	Private Sub PopulateCountryLists()
		Try
			CCBillCountryField.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetAllCountries(True)
			CCBillCountryField.DataTextField = "DisplayName"
			CCBillCountryField.DataValueField = "Code"
			CCBillCountryField.DataBind()
			CCShipCountryField.DataSource = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetAllCountries(True)
			CCShipCountryField.DataTextField = "DisplayName"
			CCShipCountryField.DataValueField = "Code"
			CCShipCountryField.DataBind()
		Catch ex As Exception
			msg.ShowException(ex)
		End Try
	End Sub

	Private Sub LoadYears()
		Dim myListItem As ListItem
		CCExpYearField.Items.Clear()
		' UTC converted to server local time, so the first year follows the server's clock.
		Dim currentDate As System.DateTime = System.DateTime.UtcNow.ToLocalTime
		Dim currentYear As Integer = currentDate.Year
		Dim i As Integer = 0
		' Ten entries starting at the current year: a current year Y lists Y through Y+9, with
		' text and value both the year. A stored expiry year outside this range has no matching
		' item for PopulateForm to select.
		For i = 0 To 9 Step 1
			myListItem = New ListItem
			myListItem.Text = CStr(i + currentYear)
			myListItem.Value = CStr(i + currentYear)
			CCExpYearField.Items.Add(myListItem)
			myListItem = Nothing
		Next
		i = 0
		currentYear = 0
	End Sub

	Private Sub LoadOrder()
		Try
			' The order is fetched even when OrderID is 0, but only a positive ID binds the
			' displays. Any exception in these steps is reported with its message and stops the
			' bindings that follow it.
			thisOrder = TorriTra.IXNOTRO.Core.OrderServices.GetExistingOrder(OrderID)
			If OrderID > 0 Then
				LoadPaymentInformation()
				LoadPaymentHistory()
				LoadOrderStatusImages()
				' Binding raises PackageList_ItemDataBound once for each package row, which fills
				' that package's nested item grid.
				If thisOrder.Packages.Length > 0 Then
					PackageList.Visible = True
					PackageList.DataSource = thisOrder.Packages
					PackageList.DataBind()
				End If
				If thisOrder.GetNonShippingItems.Count > 0 Then
					NonPackageItems.DataSource = thisOrder.GetNonShippingItems
					NonPackageItems.DataBind()
				End If
				dgNotes.DataSource = thisOrder.Notes
				dgNotes.DataBind()
			Else
				msg.ShowError("No Order ID to Load!")
			End If
		Catch ex As Exception
			msg.ShowError("Unable to Load Order: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Builds an HTML table into lblPaymentStatus. It opens with an optional line describing the
	''' order's main payment, followed by total, received, refunded and remaining amounts.
	''' </summary>
	Private Sub LoadPaymentInformation()
		Dim OrderGrandTotal As Decimal
		Dim OrderTotalPaid As Decimal
		Dim OrderTotalAuthorized As Decimal
		Dim OrderTotalRefunded As Decimal
		Dim OrderTotalBalance As Decimal
		Dim sBuilder As New StringBuilder
		OrderGrandTotal = thisOrder.GrandTotal
		OrderTotalAuthorized = thisOrder.PaymentTotalAuthorized
		OrderTotalPaid = thisOrder.PaymentTotalRecieved
		OrderTotalRefunded = thisOrder.PaymentTotalRefunded
		' Refunds are added back to what is owed. A grand total of 100, with 60 received and 10
		' refunded, leaves 50. PopulateForm uses the same formula, so the two must be kept in
		' step.
		OrderTotalBalance = OrderGrandTotal - OrderTotalPaid + OrderTotalRefunded
		sBuilder.Append("<table border=""0"" cellspacing=""0"" cellpadding=""1"" width=""100%"">")
		' FindPaymentMethodIndex picks the payment record that describes the order's method. A
		' negative index or one beyond Payments skips the description line.
		Dim paymentIndex As Integer = TorriTra.IXNOTRO.Core.OrderServices.FindPaymentMethodIndex(thisOrder)
		If paymentIndex >= 0 AndAlso thisOrder.Payments.Length > paymentIndex Then
			sBuilder.Append("<tr><td class=""BVSmallText"" colspan=""2"">")
			Select Case thisOrder.Payments(paymentIndex).PaymentMethod
				Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
					Select Case thisOrder.Payments(paymentIndex).CreditCardType
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Amex : sBuilder.Append("Amex ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub : sBuilder.Append("Diner's Club ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover : sBuilder.Append("Discover ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB : sBuilder.Append("JCB ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Mastercard : sBuilder.Append("Mastercard ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa : sBuilder.Append("Visa ")
						Case Else
					End Select
					' Only numbers longer than 14 characters show a tail. For a 16-character
					' number, Substring(12, 4) gives the last four digits, printed after a dash;
					' shorter values show just the type name.
					If thisOrder.Payments(paymentIndex).CreditCardNumber.Length > 14 Then
						sBuilder.Append("-" & Server.HtmlEncode(thisOrder.Payments(paymentIndex).CreditCardNumber.Substring(thisOrder.Payments(paymentIndex).CreditCardNumber.Length - 4, 4)) & " ")
					End If
					sBuilder.Append("</td></tr><tr><td class=""BVSmallText"" align=""left"">")
					sBuilder.Append("Authorized for: ")
					sBuilder.Append("</td><td class=""BVSmallText"" align=""right"">")
					sBuilder.Append(String.Format("{0:c}", OrderTotalAuthorized))
				' Non-card methods show the method name instead of an authorized amount.
				Case Else
					sBuilder.Append("Pay By: ")
					sBuilder.Append(TorriTra.IXNOTRO.Core.OrderServices.TranslatePaymentMethodCodeToString(thisOrder.Payments(paymentIndex).PaymentMethod))
			End Select
			sBuilder.Append("</td></tr>")
		End If
		sBuilder.Append("<tr><td class=""BVSmallText"" align=""left"">Total:</td><td class=""BVSmallText"" align=""right"">")
		sBuilder.Append(String.Format("{0:c}", OrderGrandTotal))
		sBuilder.Append("</td></tr>")
		sBuilder.Append("<tr><td class=""BVSmallText"" align=""left"">Received:</td><td class=""BVSmallText"" align=""right"">")
		sBuilder.Append(String.Format("{0:c}", OrderTotalPaid))
		sBuilder.Append("</td></tr>")
		sBuilder.Append("<tr><td class=""BVSmallText"" align=""left"">Refunded:</td><td class=""BVSmallText"" align=""right"">")
		sBuilder.Append(String.Format("{0:c}", OrderTotalRefunded))
		sBuilder.Append("</td></tr>")
		sBuilder.Append("<tr><td colspan=""2""><hr></td></tr>")
		sBuilder.Append("<tr><td class=""BVSmallText"" align=""left"">Remaining:</td><td class=""BVSmallText"" align=""right"">")
		sBuilder.Append(String.Format("{0:c}", OrderTotalBalance))
		sBuilder.Append("</td></tr>")
		sBuilder.Append("</table>")
		lblPaymentStatus.Text = sBuilder.ToString
	End Sub

	''' <summary>
	''' Each bound payment is formatted by dlPayments_ItemDataBound. With no order or no payments
	''' the list is left unbound.
	''' </summary>
	Private Sub LoadPaymentHistory()

		If Not thisOrder Is Nothing Then
			If Not thisOrder.Payments Is Nothing Then
				dlPayments.DataSource = thisOrder.Payments
				dlPayments.DataBind()
			End If
		End If

	End Sub

	''' <summary>
	''' Adds up to three icons, for order status, payment status and shipping status. A status
	''' without a matching Case adds no icon. Cancelled and Void share one image and differ only in
	''' alt text.
	''' </summary>
	Private Sub LoadOrderStatusImages()
		Dim statusString As New Text.StringBuilder
		Select Case thisOrder.StatusCode
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Cancelled
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Cancelled"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Complete
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderComplete.gif"" border=""0"" alt=""Complete"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderInProcess.gif"" border=""0"" alt=""In Process"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderOnHold.gif"" border=""0"" alt=""On Hold"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderProblem.gif"" border=""0"" alt=""Problem Order"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Quote
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/Cart.gif"" border=""0"" alt=""Shopping Cart"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Void
				statusString.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Voided"" width=""20"" height=""20"">&nbsp;")
		End Select
		Select Case thisOrder.PaymentStatus
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Authorized
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentAuthorized.gif"" border=""0"" alt=""Pending/Authorized"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentComplete.gif"" border=""0"" alt=""Paid/Received"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentNone.gif"" border=""0"" alt=""Unpaid"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Problem
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentError.gif"" border=""0"" alt=""Payment Error"" width=""20"" height=""20"">&nbsp;")
		End Select
		Select Case thisOrder.ShippingStatus
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingNone.gif"" border=""0"" alt=""Unknown"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.NotShipped
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingUnshipped.gif"" border=""0"" alt=""Unshipped"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingPartially.gif"" border=""0"" alt=""Partially Shipped"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped
				statusString.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingShipped.gif"" border=""0"" alt=""Shipped"" width=""20"" height=""20"">&nbsp;")
		End Select
		StatusField.Text = statusString.ToString
	End Sub

	''' <summary>
	''' Prefills the payment form from thisOrder on the first request only. It does nothing when the
	''' order failed to load.
	''' </summary>
	Private Sub PopulateForm()
		If Not thisOrder Is Nothing Then

			lblOrderNumber.Text = thisOrder.CompletedOrderID
			Dim OrderTotalAuthorized As Decimal
			Dim OrderGrandTotal As Decimal
			Dim OrderTotalPaid As Decimal
			Dim OrderTotalRefunded As Decimal
			Dim OrderTotalBalance As Decimal
			OrderTotalAuthorized = thisOrder.PaymentTotalAuthorized
			OrderGrandTotal = thisOrder.GrandTotal
			OrderTotalPaid = thisOrder.PaymentTotalRecieved
			OrderTotalRefunded = thisOrder.PaymentTotalRefunded
			OrderTotalBalance = OrderGrandTotal - OrderTotalPaid + OrderTotalRefunded

			CheckNumberField.Text = ""
			' A zero or negative balance prefills 0.00 instead of a negative amount.
			If OrderTotalBalance > 0 Then
				AmountField.Text = CType(OrderTotalBalance, String)
			Else
				AmountField.Text = "0.00"
			End If
			Dim pIndex As Integer = -1
			pIndex = TorriTra.IXNOTRO.Core.OrderServices.FindPaymentMethodIndex(thisOrder)
			' Picks the default action from the main payment's method and the balance, using the
			' same values as ShowCorrectControls and ProcessAction. Checks get 5 (accept) or 6
			' (refund). Cards get 3 (post-authorize) when an amount is authorized, 1 (charge)
			' otherwise, or 4 (refund) when nothing is owed. Other methods get 7 or 8. Without a
			' payment record, no action is selected.
			If pIndex >= 0 Then
				Select Case thisOrder.Payments(pIndex).PaymentMethod
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CheckMoneyOrder
						If OrderTotalBalance > 0 Then
							Me.CreditCardActionList.SelectByValue(CStr(5))
						Else
							Me.CreditCardActionList.SelectByValue(CStr(6))
						End If
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
						If pIndex >= 0 Then
							CCCardNumberField.Text = thisOrder.Payments(pIndex).CreditCardNumber
							CCExpMonthField.SelectByValue(CStr(thisOrder.Payments(pIndex).CreditCardExpMonth))
							CCExpYearField.SelectByValue(CStr(thisOrder.Payments(pIndex).CreditCardExpYear))
							CCHolderField.Text = thisOrder.Payments(pIndex).CreditCardHolder
							CCCardTypeField.SelectByValue(CStr(thisOrder.Payments(pIndex).CreditCardType))
						End If
						If OrderTotalBalance > 0 Then
							If OrderTotalAuthorized > 0 Then
								Me.CreditCardActionList.SelectByValue(CStr(3))
								' Post-authorization needs the earlier transaction, so the main
								' payment's reference number fills the original-transaction field.
								CCOriginalTransactionField.Text = thisOrder.Payments(pIndex).TransactionReferenceNumber
							Else
								Me.CreditCardActionList.SelectByValue(CStr(1))
							End If
						Else
							Me.CreditCardActionList.SelectByValue(CStr(4))
						End If
					Case Else
						If OrderTotalBalance > 0 Then
							Me.CreditCardActionList.SelectByValue(CStr(7))
						Else
							Me.CreditCardActionList.SelectByValue(CStr(8))
						End If
				End Select
			End If

			CCEmailField.Text = thisOrder.UserName
			CCOrderNumberField.Text = thisOrder.CompletedOrderID
			CCReferenceNumberField.Text = CStr(thisOrder.ID)

			CCBillCompanyField.Text = thisOrder.BillingAddress.CompanyName
			CCBillFirstNameField.Text = thisOrder.BillingAddress.FirstName
			CCBillMiddleInitialField.Text = thisOrder.BillingAddress.MiddleInitial
			CCBillLastNameField.Text = thisOrder.BillingAddress.LastName
			CCBillAddress1Field.Text = thisOrder.BillingAddress.StreetLine1
			CCBillAddress2Field.Text = thisOrder.BillingAddress.StreetLine2
			CCBillCityField.Text = thisOrder.BillingAddress.City
			' The state code is converted with CDbl. A positive code is looked up as a region to
			' show its abbreviation; otherwise the free-text state name is used. A non-numeric
			' code makes CDbl throw, and there is no Try here.
			If CDbl(thisOrder.BillingAddress.StateCode) > 0 Then
				Dim thisRegion As New TorriTra.IXNOTRO.Core.Content.Region(thisOrder.BillingAddress.StateCode)
				If Not thisRegion Is Nothing Then
					CCBillStateField.Text = thisRegion.Abbreviation
				Else
					CCBillStateField.Text = thisOrder.BillingAddress.StateName
				End If
			Else
				CCBillStateField.Text = thisOrder.BillingAddress.StateName
			End If
			CCBillPostalCodeField.Text = thisOrder.BillingAddress.PostalCode
			CCBillPhoneField.Text = thisOrder.BillingAddress.PhoneNumber
			CCBillCountryField.SelectByValue(thisOrder.BillingAddress.CountryCode)

            ' Shipping fields come only from the first package's destination, and only when the
            ' order has shipping items and at least one package. Otherwise they stay blank.
            If thisOrder.HasShippingItems AndAlso Not thisOrder.Packages Is Nothing AndAlso thisOrder.Packages.Length > 0 Then
                With thisOrder.Packages(0).DestinationAddress
                    CCShipCompanyField.Text = .CompanyName
                    CCShipFirstNameField.Text = .FirstName
                    CCShipMiddleInitialField.Text = .MiddleInitial
                    CCShipLastNameField.Text = .LastName
                    CCShipAddress1Field.Text = .StreetLine1
                    CCShipAddress2Field.Text = .StreetLine2
                    CCShipCityField.Text = .City
                    If CDbl(.StateCode) > 0 Then
                        Dim thisRegion As New TorriTra.IXNOTRO.Core.Content.Region(.StateCode)
                        If Not thisRegion Is Nothing Then
                            CCShipStateField.Text = thisRegion.Abbreviation
                        Else
                            CCShipStateField.Text = .StateName
                        End If
                    Else
                        CCShipStateField.Text = .StateName
                    End If
                    CCShipPostalCodeField.Text = .PostalCode
                    CCShipPhoneField.Text = .PhoneNumber
                    CCShipCountryField.SelectByValue(.CountryCode)
                End With
            End If
		End If
	End Sub

	''' <summary>
	''' Formats one payment history row into its lblPaymentHistory label. Header and footer rows are
	''' skipped because they carry no payment.
	''' </summary>
	Private Sub dlPayments_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles dlPayments.ItemDataBound
		If e.Item.ItemType = ListItemType.AlternatingItem _
		Or e.Item.ItemType = ListItemType.Item Then
			Dim thisPayment As TorriTra.IXNOTRO.Core.Orders.OrderPayment = CType(e.Item.DataItem, TorriTra.IXNOTRO.Core.Orders.OrderPayment)
			Dim paymentHistory As System.Web.UI.WebControls.Label = CType(e.Item.FindControl("lblPaymentHistory"), Label)
			If Not thisPayment Is Nothing Then
				Dim pString As New StringBuilder
				Select Case thisPayment.PaymentType
					Case TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Info
						pString.Append("ORDER INFO: ")
						' Info records, which ProcessCreditCard writes for authorizations and
						' voids, lose their delete button.
						Dim myDeleteButton As MetaBuilders.WebControls.ConfirmedImageButton = CType(e.Item.FindControl("btnDeletePayment"), MetaBuilders.WebControls.ConfirmedImageButton)
						If Not myDeleteButton Is Nothing Then
							myDeleteButton.Visible = False
						End If
					Case TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment
						' A card payment flagged authorization-only is labelled AUTHORIZED; every
						' other payment record is labelled PAID.
						If thisPayment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard And thisPayment.AuthorizationOnly Then
							pString.Append("AUTHORIZED: ")
						Else
							pString.Append("PAID: ")
						End If
					Case TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Refund
						pString.Append("REFUND: ")
				End Select
				pString.Append(String.Format("{0:c}", thisPayment.Amount))
				pString.Append("<br>")
				pString.Append(thisPayment.AuditDate)
				pString.Append("<br>")
				pString.Append(TorriTra.IXNOTRO.Core.OrderServices.TranslatePaymentMethodCodeToString(thisPayment.PaymentMethod))
				pString.Append("<br>")
				Select Case thisPayment.PaymentMethod
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CheckMoneyOrder
						pString.Append("Check Number: ")
						pString.Append(Server.HtmlEncode(thisPayment.CheckNumber))
						pString.Append("<br>")
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
						Select Case thisPayment.CreditCardType
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Amex : pString.Append("Amex ")
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub : pString.Append("Diner's Club ")
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover : pString.Append("Discover ")
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB : pString.Append("JCB ")
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Mastercard : pString.Append("Mastercard ")
							Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa : pString.Append("Visa ")
							Case Else
						End Select
						' Number and expiry are printed only for numbers longer than 14
						' characters, the same threshold the payment summary uses.
						If thisPayment.CreditCardNumber.Length > 14 Then
							pString.Append(Server.HtmlEncode(thisPayment.CreditCardNumber))
							pString.Append("<br>")
							pString.Append(thisPayment.CreditCardExpMonth)
							pString.Append("/")
							pString.Append(thisPayment.CreditCardExpYear)
							pString.Append("<br>")
						End If
						pString.Append("Trans. #: ")
						pString.Append(Server.HtmlEncode(thisPayment.TransactionReferenceNumber))
						pString.Append("<br>")
						pString.Append("Res. Code: ")
						pString.Append(Server.HtmlEncode(thisPayment.TransactionResponseCode))
						pString.Append("<br>")
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate
						pString.Append("Gift Certificate Number:<br>")
						pString.Append(Server.HtmlEncode(thisPayment.GiftCertificateNumber))
						pString.Append("<br>")
					Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder
						pString.Append("PO #: ")
						pString.Append(Server.HtmlEncode(thisPayment.PurchaseOrderNumber))
						pString.Append("<br>")
				End Select
				' A note made only of whitespace is left out.
				If thisPayment.Note.Trim.Length > 0 Then
					pString.Append("NOTE: ")
					pString.Append(Server.HtmlEncode(thisPayment.Note))
					pString.Append("<br>")
				End If
				If Not paymentHistory Is Nothing Then
					paymentHistory.Text = pString.ToString
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Updates the visible panel for the new action, then rebuilds thisOrder and the display
	''' bindings. The form fields are not prefilled again.
	''' </summary>
	Private Sub CreditCardActionList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreditCardActionList.SelectedIndexChanged
		ShowCorrectControls()
		LoadOrder()
	End Sub

	''' <summary>
	''' Maps the action value to a panel: card actions 1 to 4 and 99, check actions 5 and 6, other
	''' methods 7 and 8. Any other value, including an empty selection, hides all three panels.
	''' </summary>
	Private Sub ShowCorrectControls()
		Select Case Me.CreditCardActionList.SelectedValue
			Case "1", "2", "3", "4", "99"
				'credit card 
				pnlCheck.Visible = False
				pnlCreditCard.Visible = True
				pnlOther.Visible = False
			Case "5", "6"
				' check
				pnlCheck.Visible = True
				pnlCreditCard.Visible = False
				pnlOther.Visible = False
			Case "7", "8"
				' other payment method
				pnlCheck.Visible = False
				pnlCreditCard.Visible = False
				pnlOther.Visible = True
			Case Else
				pnlCheck.Visible = False
				pnlCreditCard.Visible = False
				pnlOther.Visible = False
		End Select
	End Sub

	''' <summary>
	''' A validated return URL comes first, then the order details page for a known order, then the
	''' order list.
	''' </summary>
	Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
		If RedirectURL.Length > 0 Then
			Response.Redirect(RedirectURL)
		Else
			If OrderID > 0 Then
				Response.Redirect("Orders_Details.aspx?id=" & OrderID)
			Else
				Response.Redirect("Orders_default.aspx")
			End If
		End If
	End Sub

	Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
		' The selected action value is converted to an integer for ProcessAction; btnSubmit2_Click
		' does the same.
		ProcessAction(CType(Me.CreditCardActionList.SelectedValue, Integer))
	End Sub

	''' <summary>
	''' Card actions 1 to 3 pass the same mode, action 4 maps to mode 5 (refund) and action 99 to
	''' mode 4 (void). Actions 5 to 8 only record a payment, with no card processing.
	''' </summary>
	Private Sub ProcessAction(ByVal paymentAction As Integer)
		Select Case paymentAction
			Case 1
				ProcessCreditCard(1)
			Case 2
				ProcessCreditCard(2)
			Case 3
				ProcessCreditCard(3)
			Case 4
				ProcessCreditCard(5)
			Case 5 ' accept check
				' Builds a check payment from the amount and check number fields. CDec throws on a
				' non-numeric amount, and nothing here catches it.
				Dim thisPayment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
				thisPayment.Amount = CDec(AmountField.Text)
				thisPayment.AuditDate = Date.Now
				thisPayment.AuthorizationOnly = False
				thisPayment.CheckNumber = CheckNumberField.Text.Trim
				thisPayment.OrderID = OrderID
				thisPayment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CheckMoneyOrder
				thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment
				TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(thisPayment)
			Case 6 ' refund check
				Dim thisPayment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
				thisPayment.Amount = CDec(AmountField.Text)
				thisPayment.AuditDate = Date.Now
				thisPayment.AuthorizationOnly = False
				thisPayment.CheckNumber = CheckNumberField.Text.Trim
				thisPayment.OrderID = OrderID
				thisPayment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CheckMoneyOrder
				thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Refund
				TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(thisPayment)
			Case 7 ' other payment
				Dim thisPayment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
				thisPayment.Amount = CDec(AmountField.Text)
				thisPayment.AuditDate = Date.Now
				thisPayment.AuthorizationOnly = False
				thisPayment.OrderID = OrderID
				' The method comes from the other-payment list, whose selected value is cast to
				' the payment method enum.
				thisPayment.PaymentMethod = CType(OtherPaymentTypeField.SelectedValue, TorriTra.IXNOTRO.Interfaces.PaymentMethod)
				thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment
				TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(thisPayment)
			Case 8 ' other refund
				Dim thisPayment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
				thisPayment.Amount = CDec(AmountField.Text)
				thisPayment.AuditDate = Date.Now
				thisPayment.AuthorizationOnly = False
				thisPayment.OrderID = OrderID
				thisPayment.PaymentMethod = CType(OtherPaymentTypeField.SelectedValue, TorriTra.IXNOTRO.Interfaces.PaymentMethod)
				thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Refund
				TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(thisPayment)
			Case 0
				msg.ShowWarning("Please select an action first")
			Case 99
				ProcessCreditCard(4)
		End Select
		' Runs after every action, including 0 and unmatched values: payment status first, then
		' completion status. LoadOrder follows so the summary and history show the new record.
		TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderPaymentStatus(OrderID)
        TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderCompleteStatus(OrderID)
		LoadOrder()
	End Sub

	''' <summary>
	''' The DataKeys entry at the row index gives the payment ID. A non-positive ID skips the
	''' delete, but payment status is still re-evaluated and the order reloaded. Unlike
	''' ProcessAction, completion status is not re-evaluated.
	''' </summary>
	Private Sub dlPayments_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlPayments.DeleteCommand
		Dim paymentID As Integer = 0
		paymentID = CInt(dlPayments.DataKeys(e.Item.ItemIndex))
		If paymentID > 0 Then
			TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.Delete(paymentID)
		End If
		TorriTra.IXNOTRO.Core.OrderServices.EvaluateOrderPaymentStatus(OrderID)
		LoadOrder()
	End Sub

	Private Sub btnSubmit2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSubmit2.Click
		ProcessAction(CType(Me.CreditCardActionList.SelectedValue, Integer))
	End Sub

	''' <summary>
	''' Public so PackageList_ItemDataBound can attach it to each nested package grid. It looks up
	''' the item by the grid's DataKey and fills cells 0, 1, 2 and 4, leaving cell 3 to the grid's
	''' own binding. An item that is not found leaves the row as bound.
	''' </summary>
	Public Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
		If e.Item.ItemType = ListItemType.Item _
		Or e.Item.ItemType = ListItemType.AlternatingItem Then
			Dim thisSender As DataGrid = CType(sender, DataGrid)
			Dim sID As String = CStr(thisSender.DataKeys.Item(e.Item.ItemIndex))
			Dim thisItem As TorriTra.IXNOTRO.Core.Orders.OrderItem = TorriTra.IXNOTRO.Core.OrderServices.OrderItems.GetByID(CInt(sID))
			If Not thisItem Is Nothing Then
				CType(e.Item, TableRow).Cells(0).Text = Server.HtmlEncode(TorriTra.IXNOTRO.Core.OrderServices.OrderItems.GetDisplaySKUForItem(thisItem))
				' The display name is HTML-encoded. A non-blank description follows it after a
				' line break.
				Dim dispNameDesc As String = Server.HtmlEncode(thisItem.DisplayName)
				If thisItem.DisplayDescription.Trim.Length > 0 Then
					dispNameDesc &= "<br>" & thisItem.DisplayDescription
				End If
				CType(e.Item, TableRow).Cells(1).Text = dispNameDesc
				CType(e.Item, TableRow).Cells(2).Text = String.Format("{0:c}", thisItem.AdjustedSitePrice)
				CType(e.Item, TableRow).Cells(4).Text = String.Format("{0:c}", thisItem.LineTotal)
			End If
			thisItem = Nothing
		End If
	End Sub

	''' <summary>
	''' For each package row, the nested PackageItems grid gets the item-formatting handler and its
	''' items from thisOrder. It runs inside LoadOrder's binding, after thisOrder has been set.
	''' </summary>
	Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
		If e.Item.ItemType = ListItemType.Item _
		Or e.Item.ItemType = ListItemType.AlternatingItem Then
			Dim sID As String = CStr(Me.PackageList.DataKeys.Item(e.Item.ItemIndex))
			Dim thisPackage As TorriTra.IXNOTRO.Core.Shipping.Package = TorriTra.IXNOTRO.Core.ShippingServices.Packages.GetPackageByID(CInt(sID))
			If Not thisPackage Is Nothing Then
				Dim ItemsDataGrid As DataGrid = CType(e.Item.FindControl("PackageItems"), DataGrid)
				If Not ItemsDataGrid Is Nothing Then
					' The handler is attached before DataBind, so each item row is formatted as it
					' is created.
					AddHandler ItemsDataGrid.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
					ItemsDataGrid.DataSource = thisOrder.GetItemsForPackage(thisPackage.ID)
					ItemsDataGrid.DataBind()
				End If
			End If
			thisPackage = Nothing
		End If
	End Sub

	''' <summary>
	''' Copies the billing, card and shipping fields into a card terminal, runs the mode, and
	''' records the result. Modes are 1 charge, 2 authorize, 3 post-authorize, 4 void and 5 refund.
	''' Any exception, from parsing the fields or from the terminal, is shown through msg.
	''' </summary>
	Private Function ProcessCreditCard(ByVal mode As Integer) As Boolean
		Dim ccOK As Boolean = False
		Try

			Dim ccTerminal As New TorriTra.IXNOTRO.Core.Payment.CreditCardTerminal
			ccTerminal.FirstName = CCBillFirstNameField.Text
			ccTerminal.MiddleInitial = CCBillMiddleInitialField.Text
			ccTerminal.LastName = CCBillLastNameField.Text
			ccTerminal.CompanyName = CCBillCompanyField.Text
			ccTerminal.AddressLine1 = CCBillAddress1Field.Text
			ccTerminal.AddressLine2 = CCBillAddress2Field.Text
			ccTerminal.City = CCBillCityField.Text
			ccTerminal.Region = CCBillStateField.Text
			ccTerminal.Country = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetISOCode(CCBillCountryField.SelectedValue)
			ccTerminal.PostalCode = CCBillPostalCodeField.Text
			ccTerminal.EmailAddress = CCEmailField.Text
			ccTerminal.PhoneNumber = CCBillPhoneField.Text
			ccTerminal.CreditCardNumber = CCCardNumberField.Text
			ccTerminal.CreditCardExpirationMonth = CInt(CCExpMonthField.SelectedValue)
			ccTerminal.CreditCardExpirationYear = CInt(CCExpYearField.SelectedValue)
			ccTerminal.CreditCardType = CType(CInt(CCCardTypeField.SelectedValue), TorriTra.IXNOTRO.Interfaces.CreditCardType)
			ccTerminal.CreditCardHolderName = CCHolderField.Text
			ccTerminal.Amount = CDec(AmountField.Text)
			' Math.Round on a Decimal rounds halves to even: 12.345 becomes 12.34 and 12.355
			' becomes 12.36. The rounded amount is also what the payment record stores.
			ccTerminal.Amount = Math.Round(ccTerminal.Amount, 2)
			ccTerminal.OriginalTransactionID = CCOriginalTransactionField.Text
			ccTerminal.CreditCardVerificationCode = CCCodeField.Text
			ccTerminal.MerchantOrderNumber = CCReferenceNumberField.Text
			ccTerminal.OrderNumber = CCOrderNumberField.Text
			ccTerminal.RequireVerificationCode = False
			ccTerminal.UseAVS = False
			ccTerminal.ShipFirstName = CCShipFirstNameField.Text
			ccTerminal.ShipMiddleInitial = CCShipMiddleInitialField.Text
			ccTerminal.ShipLastName = CCShipLastNameField.Text
			ccTerminal.ShipCompanyName = CCShipCompanyField.Text
			ccTerminal.ShipAddressLine1 = CCShipAddress1Field.Text
			ccTerminal.ShipAddressLine2 = CCShipAddress2Field.Text
			ccTerminal.ShipCity = CCShipCityField.Text
			ccTerminal.ShipRegion = CCShipStateField.Text
			ccTerminal.ShipCountry = TorriTra.IXNOTRO.Core.ContentServices.Countries.GetISOCode(CCShipCountryField.SelectedValue)
			ccTerminal.ShipPostalCode = CCShipPostalCodeField.Text

			' The payment record is built before the terminal call, and the response fields are
			' added after it, so both the success and failure messages can show them.
			Dim thisPayment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
			thisPayment.Amount = ccTerminal.Amount
			thisPayment.AuditDate = Date.Now
			thisPayment.AuthorizationOnly = False
			thisPayment.CreditCardExpMonth = ccTerminal.CreditCardExpirationMonth
			thisPayment.CreditCardExpYear = ccTerminal.CreditCardExpirationYear
			thisPayment.CreditCardHolder = ccTerminal.CreditCardHolderName
			thisPayment.CreditCardNumber = ccTerminal.CreditCardNumber
			thisPayment.CreditCardType = ccTerminal.CreditCardType
			thisPayment.OrderID = OrderID
			thisPayment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
			Select Case mode
				Case 1 ' charge
					ccOK = ccTerminal.Charge()
					thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment
				Case 2
					ccOK = ccTerminal.Authorize()
					' An authorization is stored as an Info record flagged authorization-only.
					thisPayment.AuthorizationOnly = True
					thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Info
				Case 3
					ccOK = ccTerminal.PostAuthorize()
					thisPayment.AuthorizationOnly = False
					thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment
				Case 4
					ccOK = ccTerminal.Void()
					thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Info
				Case 5
					ccOK = ccTerminal.Refund()
					thisPayment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Refund
			End Select
			thisPayment.TransactionReferenceNumber = ccTerminal.ResponseTransactionID
			thisPayment.TransactionResponseCode = ccTerminal.ResponseCode
			' The note is the gateway's response message followed by " AVS=" and the AVS response
			' code.
			thisPayment.Note = ccTerminal.ResponseMessage
			thisPayment.Note &= " AVS=" & ccTerminal.AVSResponseCode
			' Only successful transactions are saved. Modes 1, 3, 4 and 5 add a new payment
			' record, while mode 2 goes to UpdateMasterPaymentAuthorization instead. A failed
			' transaction only shows a warning with its code and note.
			If ccOK Then
				Select Case mode
					Case 1, 3, 4, 5
						TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(thisPayment)
					Case 2
						TorriTra.IXNOTRO.Core.OrderServices.UpdateMasterPaymentAuthorization(thisPayment)
				End Select
				msg.ShowOK("Transaction Complete!<br>" & _
				Server.HtmlEncode(thisPayment.TransactionResponseCode) & "<br>" & _
				Server.HtmlEncode(thisPayment.Note))
			Else
				msg.ShowWarning("Transaction Failed!<br>" & _
				"Code:" & Server.HtmlEncode(thisPayment.TransactionResponseCode) & "<br>" & _
				Server.HtmlEncode(thisPayment.Note))
			End If
		Catch ex As Exception
			msg.ShowException(ex)
		End Try
	End Function

	''' <summary>
	''' A URL counts as local only if it parses as a relative URI and, once trimmed, with
	''' backslashes turned into slashes and tabs and line breaks removed, does not start with "//".
	''' For example, "Orders_Details.aspx?id=5" passes, "\\host/x" becomes "//host/x" and fails, and
	''' an absolute http address fails the relative parse.
	''' </summary>
	Private Function IsLocalUrl(ByVal url As String) As Boolean
		Dim u As Uri = Nothing
		If Not Uri.TryCreate(url, UriKind.Relative, u) Then Return False
		Dim s As String = url.Trim().Replace("\", "/").Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "")
		Return Not s.StartsWith("//")
	End Function

End Class
