Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.Shipping
Imports TorriTra.IXNOTRO.Core.Security
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Shows one order to an administrator and lets them change it. The order ID comes from the query
''' string on the first request and is kept in ViewState after that. Every request reloads the order
''' into the thisOrder field, which all the loaders and handlers read. LoadOrderInfo fills the
''' display controls by calling the status icon, action list, payment and gift certificate loaders
''' in turn, and the package and line item grids are formatted row by row in their ItemDataBound
''' handlers. Deleting a note, adding a note and running an action change data through the services,
''' then call LoadOrderInfo(True) so the page shows what was stored.
''' </summary>
Public Class orders_details
	Inherits BaseAdminPage

#Region " Properties "
	''' <summary>
	''' Keeps the order ID in ViewState so it survives postbacks, where the query string is not read
	''' again. Returns 0 until a value is set, and Page_Load treats 0 as "no order".
	''' </summary>
	Public Property OrderID() As Integer
		Get
			If Not Me.ViewState("OrderID") Is Nothing Then
				Return CType(Me.ViewState("OrderID"), Integer)
			End If
			Return 0
		End Get
		Set(ByVal Value As Integer)
			Me.ViewState("OrderID") = Value
		End Set
	End Property
#End Region

#Region "  Web Form Designer Generated Code  "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
		' Set during Init, so the base page has the flag before any Load handler runs.
		RequiresSSLForCC = True
	End Sub

#End Region

#Region " Initialization and Page Events "

	''' <summary>
	''' Filled again on every request by Page_Load, because page fields do not last between
	''' requests. Event handlers such as the note and action handlers run after Load and depend on
	''' it already holding the current order.
	''' </summary>
	Dim thisOrder As Order

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both permission checks run on every request, postbacks included, before any order data
		' is read.
		SOLNOROStore.CheckThisPage(RolePermission.Orders)
		SOLNOROStore.CheckThisPage(RolePermission.ViewOrderDetails)
		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
			' In VB, comparing a String with <> Nothing treats Nothing as an empty string, so a
			' missing or empty id both skip the assignment. A non-numeric id makes CType throw
			' here, and this line is outside the Try below.
			If Request.Params("id") <> Nothing Then
				OrderID = CType(Request.Params("id"), Integer)
			End If
		End If

		' Runs even when OrderID is 0. The message below is what tells the user that no order was
		' chosen.
		thisOrder = OrderServices.GetExistingOrder(OrderID)

		' Controls keep their values in ViewState across postbacks, so the full load happens only
		' on the first request. Handlers that change data reload the page themselves.
		If Not Page.IsPostBack Then 'make sure we only run this once in a postback
			If (OrderID > 0) Then
				Try
					' Passes False because thisOrder was fetched just above, so reading it again
					' would be redundant.
					LoadOrderInfo(False)
				Catch ex As Exception
					msg.ShowException(ex)
				End Try
			Else

				msg.ShowError("No Order ID to Load!")
			End If

		End If

	End Sub

	Private Sub LoadOrderInfo(ByVal refreshOrder As Boolean)
		Try
			' Handlers pass True after they change stored data, so the display reflects the update
			' and not the copy loaded at the start of the request.
			If refreshOrder Then thisOrder = TorriTra.IXNOTRO.Core.OrderServices.GetExistingOrder(OrderID)

			' Must come before the StatusField line below. This call overwrites StatusField.Text
			' with the icons, and the later line appends the text to it.
			LoadOrderStatusImages()

			LoadActionList()

			'info part of screen
			OrderNumberField.Text = thisOrder.CompletedOrderID
			' Builds the mail subject from the site name and order number, for example "MyStore
			' Order 1001", where "MyStore" is whatever SiteName holds.
			Dim controlText As String = WebAppSettings.SiteName
			controlText &= " Order " & thisOrder.CompletedOrderID

			' The whole mailto URL, including subject and body, is HTML-encoded as one string and
			' placed in the href. The link text is the encoded user name.
			UsernameField.Text = "<a class=""BVSmallText"" href=""" & Server.HtmlEncode("mailto:" & thisOrder.UserName & "?subject=" & controlText & "&body=" & thisOrder.BillingAddress.FirstName & ",") & """>" & Server.HtmlEncode(thisOrder.UserName) & "</a>" 'Name
			' Appends with &= after a "<br>", so the friendly status text appears under the icons
			' set by LoadOrderStatusImages.
			StatusField.Text &= "<br>" & OrderServices.TranslateOrderCodesToFriendlyName(thisOrder.StatusCode, thisOrder.PaymentStatus, thisOrder.ShippingStatus)
			TimeOfOrderField.Text = thisOrder.TimeOfOrder
			' The trim is used only for the emptiness test, so instructions made only of spaces
			' show "none". Non-blank instructions are shown encoded and untrimmed.
			If thisOrder.Instructions.Trim.Length > 0 Then
				lblInstructions.Text = Server.HtmlEncode(thisOrder.Instructions)
			Else
				lblInstructions.Text = "none"
			End If
			' When there are no packages, the package list is not made visible and
			' lblShippingMethod is not set here.
			If thisOrder.Packages.Length > 0 Then
				PackageList.Visible = True
				' Each row is filled by PackageList_ItemDataBound, which also binds that package's
				' item grid.
				PackageList.DataSource = thisOrder.Packages
				PackageList.DataBind()

				'show the shipping method from the first package
				Dim thisPackage As Package = thisOrder.Packages(0)
				' Only the first package's method is shown, even if other packages use a different
				' method.
				lblShippingMethod.Text = thisPackage.ShippingMethodName
				thisPackage = Nothing
			End If
			'Show the non-package items at the bottom of the shipping screen.
			If thisOrder.GetNonShippingItems.Count > 0 Then
				' The rows are formatted by NonPackageItems_ItemDataBound, which reads each item
				' by its data key.
				NonPackageItems.DataSource = thisOrder.GetNonShippingItems()
				NonPackageItems.DataBind()
			End If
			BillingAddressField.Text = ContactServices.Addresses.ToHtmlString(thisOrder.BillingAddress)


			LoadPaymentInformation()
			' Cleared first because the loop below appends, and a refresh would otherwise add the
			' coupons again. Two coupons give "A<br>B<br>", with a trailing break.
			CouponField.Text = ""
			If thisOrder.Coupons.Length = 0 Then
				CouponField.Text = "none"
			Else
				Dim i As Integer
				For i = 0 To thisOrder.Coupons.Length - 1
					CouponField.Text &= thisOrder.Coupons(i) & "<br>"
				Next
			End If

			'invoice totals
			SubTotalField.Text = String.Format("{0:c}", thisOrder.SubTotal)
			' The "{0:c}" format uses the current culture's currency format, the same as every
			' total here.
			TaxTotalField.Text = String.Format("{0:c}", thisOrder.TaxTotal)
			ShippingTotalField.Text = String.Format("{0:c}", thisOrder.ShippingTotal)
			HandlingTotalField.Text = String.Format("{0:c}", thisOrder.HandlingFee)
			GrandTotalField.Text = String.Format("{0:c}", thisOrder.GrandTotal)
			GiftWrappingTotalField.Text = String.Format("{0:c}", thisOrder.GiftWrapCharge)

			'Notes.
			dgNotes.DataSource = thisOrder.Notes
			' The grid's data keys are what dgNotes_DeleteCommand uses to find the note to delete.
			dgNotes.DataBind()

			' Passes the order's own ID rather than the OrderID property. They are normally the
			' same once the order has loaded.
			loadGiftCertificates(thisOrder.ID)

		Catch ex As Exception
			msg.ShowException(ex)
		End Try

	End Sub

	''' <summary>
	''' Builds one HTML table and puts it in PaymentMethodField. It has a payment method row when
	''' one can be found, then rows for Total, Received, Refunded and Remaining.
	''' </summary>
	Private Sub LoadPaymentInformation()
		Dim sbPayHistory As New StringBuilder
		Dim totalOwed As Decimal
		Dim totalAuth As Decimal
		Dim totalPaid As Decimal
		Dim totalRefunded As Decimal
		Dim remaining As Decimal
		Dim creditCardNumber As String

		totalOwed = thisOrder.GrandTotal
		totalAuth = thisOrder.PaymentTotalAuthorized
		totalPaid = thisOrder.PaymentTotalRecieved
		totalRefunded = thisOrder.PaymentTotalRefunded

		' Refunds are added back to what is owed. For example, owed 100, paid 80 and refunded 10
		' gives (100 - 80) + 10 = 30 remaining.
		remaining = (totalOwed - totalPaid) + totalRefunded

		sbPayHistory.Append("<table border=""0"" cellspacing=""0"" cellpadding=""1"" width=""100%"">")

		Dim currentPaymentMethod As Integer
		currentPaymentMethod = OrderServices.FindPaymentMethodIndex(thisOrder)
		' Guards both ends of the index. A negative result or an index past the end of Payments
		' skips the method row, and the totals rows are still written.
		If currentPaymentMethod >= 0 AndAlso thisOrder.Payments.Length > currentPaymentMethod Then
			sbPayHistory.Append("<tr><td class=""BVSmallText"" colspan=""2"">")

			Select Case thisOrder.Payments(currentPaymentMethod).PaymentMethod
				Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
					' A card type not listed here writes no name, and the row goes on with the
					' digits.
					Select Case thisOrder.Payments(currentPaymentMethod).CreditCardType
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.AmericanExp
							sbPayHistory.Append("Amex ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub
							sbPayHistory.Append("Diner's Club ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover
							sbPayHistory.Append("Discover ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB
							sbPayHistory.Append("JCB ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.MasterCard
							sbPayHistory.Append("Mastercard ")
						Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa
							sbPayHistory.Append("Visa ")
					End Select
					' Shows only the last four characters, and only for numbers longer than 14
					' characters. For a 16-character number it writes characters 13 to 16, and a
					' number of 14 or fewer characters shows no digits at all.
					If thisOrder.Payments(currentPaymentMethod).CreditCardNumber.Length > 14 Then
						creditCardNumber = thisOrder.Payments(currentPaymentMethod).CreditCardNumber.Substring(thisOrder.Payments(currentPaymentMethod).CreditCardNumber.Length - 4, 4) & " "
						sbPayHistory.Append(creditCardNumber)
					End If
					' Only credit card payments get the "Authorized for" row. Other methods show
					' just "Pay By:" and the method name.
					sbPayHistory.Append("</td></tr><tr><td class=""BVSmallText"" align=""left"">")
					sbPayHistory.Append("Authorized for: ")
					sbPayHistory.Append("</td><td class=""BVSmallText"" align=""right"">")
					sbPayHistory.Append(String.Format("{0:c}", totalAuth))
				Case Else
					sbPayHistory.Append("Pay By: ")
					sbPayHistory.Append(OrderServices.TranslatePaymentMethodCodeToString(thisOrder.Payments(currentPaymentMethod).PaymentMethod))
			End Select
			sbPayHistory.Append("</td></tr>")
		End If

		sbPayHistory.Append("<tr><td class=""BVSmallText"" align=""left"">Total:</td><td class=""BVSmallText"" align=""right"">")
		sbPayHistory.Append(String.Format("{0:c}", totalOwed))
		sbPayHistory.Append("</td></tr>")

		sbPayHistory.Append("<tr><td class=""BVSmallText"" align=""left"">Received:</td><td class=""BVSmallText"" align=""right"">")
		sbPayHistory.Append(String.Format("{0:c}", totalPaid))
		sbPayHistory.Append("</td></tr>")

		sbPayHistory.Append("<tr><td class=""BVSmallText"" align=""left"">Refunded:</td><td class=""BVSmallText"" align=""right"">")
		sbPayHistory.Append(String.Format("{0:c}", totalRefunded))
		sbPayHistory.Append("</td></tr>")

		sbPayHistory.Append("<tr><td colspan=""2""><hr></td></tr>")

		sbPayHistory.Append("<tr><td class=""BVSmallText"" align=""left"">Remaining:</td><td class=""BVSmallText"" align=""right"">")
		sbPayHistory.Append(String.Format("{0:c}", remaining))
		sbPayHistory.Append("</td></tr>")

		sbPayHistory.Append("</table>")

		' The label is fully replaced here, so calling this again on refresh does not duplicate
		' the table.
		PaymentMethodField.Text = String.Empty
		PaymentMethodField.Text = sbPayHistory.ToString()

	End Sub

	''' <summary>
	''' Builds up to three 20x20 icons: one each for order status, payment status and shipping
	''' status. A value matching no case adds no icon for that group. The result replaces
	''' StatusField.Text.
	''' </summary>
	Private Sub LoadOrderStatusImages()
		Dim sb As New System.Text.StringBuilder

		'OrderStatusCodes
		Select Case thisOrder.StatusCode
			' Cancelled and Void use the same image but have different alt text.
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Cancelled
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Cancelled"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderComplete.gif"" border=""0"" alt=""Complete"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderInProcess.gif"" border=""0"" alt=""In Process"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderOnHold.gif"" border=""0"" alt=""On Hold"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderProblem.gif"" border=""0"" alt=""Problem Order"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.ShoppingCart
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/Cart.gif"" border=""0"" alt=""Shopping Cart"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Void
				sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Voided"" width=""20"" height=""20"">&nbsp;")
		End Select

		'OrderPaymnetStatus
		Dim mypaystat As TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus
		mypaystat = thisOrder.PaymentStatus
		Select Case mypaystat
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.PendingAuthorize
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentAuthorized.gif"" border=""0"" alt=""Pending/Authorized"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Paid
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentComplete.gif"" border=""0"" alt=""Paid/Received"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Unpaid
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentNone.gif"" border=""0"" alt=""Unpaid"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.PaymentError
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentError.gif"" border=""0"" alt=""Payment Error"" width=""20"" height=""20"">&nbsp;")
		End Select

		Select Case thisOrder.ShippingStatus
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingNone.gif"" border=""0"" alt=""Unknown"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingUnshipped.gif"" border=""0"" alt=""Unshipped"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingPartially.gif"" border=""0"" alt=""Partially Shipped"" width=""20"" height=""20"">&nbsp;")
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingShipped.gif"" border=""0"" alt=""Shipped"" width=""20"" height=""20"">&nbsp;")
		End Select

		' Assigns with = rather than &=, so any old text is dropped. LoadOrderInfo then appends
		' the friendly status to this.
		StatusField.Text = sb.ToString

	End Sub

	''' <summary>
	''' Hides the panel first, so on a refresh an order that has no certificates, or a null table,
	''' leaves it hidden.
	''' </summary>
	Private Sub loadGiftCertificates(ByVal giftOrderID As Integer)
		pnlGiftCertificates.Visible = False
		Dim dt As DataTable = TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.SelectByOrderID(giftOrderID)
		If dt Is Nothing OrElse dt.Rows.Count <= 0 Then Exit Sub
		pnlGiftCertificates.Visible = True
		dgGiftCertificates.DataSource = dt
		' Each row's cell text is built by dgGiftCertificates_ItemDataBound.
		dgGiftCertificates.DataBind()
	End Sub


#End Region

#Region "Order Action Selector"
	''' <summary>
	''' Rebuilds the dropdown from scratch every time the order loads, so it always matches the
	''' current statuses. Each item value is a numeric code that ProcessAction switches on.
	''' </summary>
	Private Sub LoadActionList()
		'Basically, show the possible actions based on the current state of the order.
		' This is a full list of all possible actions, only shows actions that are useful to preform.
		ActionList.Items.Clear()
		' Headings and separators use the value "0". ProcessAction has no case for 0, so choosing
		' one does nothing except reload the page.
		ActionList.Items.Add(New ListItem("- Select an Action -", "0"))
		ActionList.Items.Add(New ListItem("---------------------------", "0"))
		ActionList.Items.Add(New ListItem("Edit Order", "5000"))
		ActionList.Items.Add(New ListItem("Send Status by Email", "6000"))
		ActionList.Items.Add(New ListItem("Send Drop Shipper Email", "6001"))
		ActionList.Items.Add(New ListItem("---------------------------", "0"))

		'Payment Status/Actions
		Select Case thisOrder.PaymentStatus
			' Each payment state offers only the payment-status changes that move away from it. A
			' status matching no case adds nothing between the separators.
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.PendingAuthorize 'Pending/Auth
				ActionList.Items.Add(New ListItem("Receive Payment", "3000"))
				ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
				ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Paid 'Recieved
				' Uses the same code 3000 as "Receive Payment", so it also goes to the receive
				' payment page.
				ActionList.Items.Add(New ListItem("Issue Credits", "3000"))
				ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
				ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Unpaid  'Nonerecived
				ActionList.Items.Add(New ListItem("Receive Payment", "3000"))
				ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
				ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.PaymentError  'Payment Error
				ActionList.Items.Add(New ListItem("Recieve Payment", "3000"))
				ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
				ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
				ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
		End Select
		ActionList.Items.Add(New ListItem("---------------------------", "0"))

		'Shipping Status/Actions
		Select Case thisOrder.ShippingStatus
			' The choices depend on the current shipping status. "Ship Items" (4000) goes to the
			' ship page, and it is not offered once the order is fully shipped.
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown  'Unknown
				ActionList.Items.Add(New ListItem("Ship Items", "4000"))
				ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
				ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
				ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped  'Unshipped
				ActionList.Items.Add(New ListItem("Ship Items", "4000"))
				ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
				ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped  'partially
				ActionList.Items.Add(New ListItem("Ship Items", "4000"))
				ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
				ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped 'Shipped
				ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
				ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
		End Select

		'Order Status/Actions
		ActionList.Items.Add(New ListItem("---------------------------", "0"))
		' "Edit Order" (5000) is added here again, on top of the one in the first section. Any
		' status other than the four listed, for example Cancelled, Void or ShoppingCart, falls to
		' Case Else and gets all five choices.
		Select Case thisOrder.StatusCode
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess 'In Process
				ActionList.Items.Add(New ListItem("Edit Order", "5000"))
				ActionList.Items.Add(New ListItem("Mark On Hold", "5200"))
				ActionList.Items.Add(New ListItem("Mark Completed", "5003"))
				ActionList.Items.Add(New ListItem("Mark As Problem", "5100"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold 'OnHold
				ActionList.Items.Add(New ListItem("Edit Order", "5000"))
				ActionList.Items.Add(New ListItem("Mark In Process", "5002"))
				ActionList.Items.Add(New ListItem("Mark Completed", "5003"))
				ActionList.Items.Add(New ListItem("Mark As Problem", "5100"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem 'Problem 
				ActionList.Items.Add(New ListItem("Edit Order", "5000"))
				ActionList.Items.Add(New ListItem("Mark In Process", "5002"))
				ActionList.Items.Add(New ListItem("Mark On Hold", "5200"))
				ActionList.Items.Add(New ListItem("Mark Completed", "5003"))
			Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed ' Order completed state
				ActionList.Items.Add(New ListItem("Edit Order", "5000"))
				ActionList.Items.Add(New ListItem("Mark In Process", "5002"))
				ActionList.Items.Add(New ListItem("Mark On Hold", "5200"))
				ActionList.Items.Add(New ListItem("Mark As Problem", "5100"))
			Case Else
				ActionList.Items.Add(New ListItem("Edit Order", "5000"))
				ActionList.Items.Add(New ListItem("Mark In Process", "5002"))
				ActionList.Items.Add(New ListItem("Mark On Hold", "5200"))
				ActionList.Items.Add(New ListItem("Mark Completed", "5003"))
				ActionList.Items.Add(New ListItem("Mark As Problem", "5100"))
		End Select

		'show printing options
		ActionList.Items.Add(New ListItem("---------------------------", "0"))
		' The print codes 7000 to 7002 redirect to the print pages, with a return URL back to this
		' order.
		ActionList.Items.Add(New ListItem("Print Packing Slip", "7000"))
		ActionList.Items.Add(New ListItem("Print Invoice", "7001"))
		ActionList.Items.Add(New ListItem("Print Admin Receipt", "7002"))

	End Sub

#End Region

	''' <summary>
	''' Public and shared. PackageList_ItemDataBound also attaches this handler to each package's
	''' inner grid, so package items and non-package items are formatted the same way. It reads the
	''' item ID from the sender grid's DataKeys, so any grid using it must set that key.
	''' </summary>
	Public Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
		'Order Line Items
		If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
			' Header, footer and separator rows have no data key, so only Item and AlternatingItem
			' rows are processed.
			Dim itemKey As String = CType(sender, WebControls.DataGrid).DataKeys(e.Item.ItemIndex)

			' CInt assumes the key is numeric. Each row loads its item again by ID to get the
			' display SKU and the prices.
			Dim thisItem As OrderItem = OrderServices.OrderItems.GetByID(CInt(itemKey))

			' If the item cannot be found, the row keeps the values the grid bound from its data
			' source.
			If thisItem Is Nothing = False Then


				Dim sTemp As String = ""

				e.Item.Cells(0).Text = OrderServices.OrderItems.GetDisplaySKUForItem(thisItem)

				sTemp = thisItem.DisplayName

				'Options part of screen
				'Show item options
				If thisItem.DisplayDescription.Trim.Length > 0 Then sTemp &= "<br>" & thisItem.DisplayDescription
				e.Item.Cells(1).Text = sTemp

				' Fills cells 0, 1, 2 and 4 only. Cell 3 keeps whatever the grid's column binding
				' produces.
				e.Item.Cells(2).Text = String.Format("{0:c}", thisItem.AdjustedSitePrice)
				e.Item.Cells(4).Text = String.Format("{0:c}", thisItem.LineTotal)

			End If
			thisItem = Nothing

		End If


	End Sub

	''' <summary>
	''' For each package row it reloads the package by its data key, writes the address plus any
	''' tracking link into the PackageShipAddress label, and binds the package's items into the
	''' nested PackageItems grid.
	''' </summary>
	Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
		If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
			Dim key As String = CType(sender, DataList).DataKeys(e.Item.ItemIndex)

			Dim p As Package = ShippingServices.Packages.GetPackageByID(CInt(key))

			If p Is Nothing = False Then

				Dim lbl As Label = CType(e.Item.FindControl("PackageShipAddress"), Label)
				' FindControl returns Nothing when the row template has no such control, so each
				' control is checked before use.
				If lbl Is Nothing = False Then
					lbl.Text = ContactServices.Addresses.ToHtmlString(p.DestinationAddress)

					'add tracking info if needed
					If p.TrackingNumber.Trim.Length > 0 Then
						' Added only for packages with a non-blank tracking number. The link is
						' built from the number and the shipping type.
						lbl.Text &= "<br>Track #:" & ShippingServices.GenerateTrackingLink(p.TrackingNumber, p.ShippingType)
					End If
				End If
				'alias item variables to page variables
				Dim grd As DataGrid = CType(e.Item.FindControl("PackageItems"), DataGrid)
				If grd Is Nothing = False Then
					'Keep the Package Binded items together in the shipping section.
					AddHandler grd.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
					' Takes the items from the already loaded thisOrder, filtered by this
					' package's ID.
					grd.DataSource = thisOrder.GetItemsForPackage(p.ID)
					grd.DataBind()
				End If

			End If
			p = Nothing

		End If
	End Sub

	Private Sub dgNotes_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgNotes.DeleteCommand
		'Delete a Note.
		Dim noteID As Integer = 0
		' The row index selects the note ID from the grid's DataKeys, which were set when dgNotes
		' was bound in LoadOrderInfo.
		noteID = CInt(dgNotes.DataKeys(e.Item.ItemIndex))
		TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.Delete(noteID)
		' Reloads with True so the notes grid is bound again without the deleted row.
		LoadOrderInfo(True)
	End Sub

	' ***New Note Code START**************************************************************
	Private Sub NewNoteField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewNoteField.TextChanged
		'Create a new Note.
		Dim newNote As New TorriTra.IXNOTRO.Core.Orders.OrderNote
		' thisOrder is already set because Page_Load runs before change events on a postback.
		newNote.OrderID = thisOrder.ID
		newNote.AuditDate = Date.Now
		' Stores the trimmed text with the current server time.
		newNote.Note = NewNoteField.Text.Trim
		TorriTra.IXNOTRO.Core.OrderServices.OrderNotes.CreateNew(newNote)
		LoadOrderInfo(True)
	End Sub
	' **New Note Code END ***************************************************************

	Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
		' The selected value always comes from the numeric codes that LoadActionList added, so
		' CInt can convert it. Response.Redirect ends the request, so the reload below only runs
		' for actions that stay on this page.
		ProcessAction(CInt(ActionList.SelectedValue), Me.OrderID)
		LoadOrderInfo(True)
	End Sub

	''' <summary>
	''' Sends the user to another page for the codes that need one, and otherwise updates the
	''' order's payment, shipping or order status through OrderServices, or sends mail. A code with
	''' no case, such as 0, changes nothing.
	''' </summary>
	Private Sub ProcessAction(ByVal actionID As Integer, ByVal targetOrderID As Integer)

		'OrderPaymentStatus
		Select Case actionID
			Case 1000
				' Reloads this same details page for the target order.
				Response.Redirect("Orders_details.aspx?id=" & targetOrderID)

			Case 3000   'Receive Payment
				Response.Redirect("Orders_ReceivePayment.aspx?id=" & targetOrderID)
			Case 3010   'Payment Status unpaid/none due
				OrderServices.UpdateOrderPaymentStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Unpaid)
			Case 3020 'Pending
				OrderServices.UpdateOrderPaymentStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.PendingAuthorize)
			Case 3030 'Paid
				OrderServices.UpdateOrderPaymentStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Paid)

				'Shipping Status
			Case 4000 'ship items
				Response.Redirect("Orders_ship.aspx?id=" & targetOrderID)
			Case 4001 'mark unshipped
				OrderServices.UpdateOrderShippingStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped)
			Case 4002 'mark partially shipped
				OrderServices.UpdateOrderShippingStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped)
			Case 4003 'Shipped/Complete.
				OrderServices.UpdateOrderShippingStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped)

				'Order Status
			Case 5000 'Edit Order.
				Response.Redirect("Orders_edit.aspx?id=" & targetOrderID)
			Case 5002  '"Mark In Process"
				OrderServices.UpdateOrderStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess)
			Case 5003  '"Mark Completed"
				OrderServices.UpdateOrderStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed)
			Case 5100  '"Mark As Problem"
				OrderServices.UpdateOrderStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem)
			Case 5200  '"Mark OnHold"
				OrderServices.UpdateOrderStatus(targetOrderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold)


				'Send Mail Methods.
			Case 6000   'send Status update email.
				msg.Clear()
				' Uses thisOrder as loaded in Page_Load, so the email reflects the order as it was
				' before this postback.
				If MailServices.EmailOrder(thisOrder, Orders.OrderEmailType.StatusUpdate) Then
					msg.ShowOK("Order Status Update E-mail sent to the customer.")
				Else
					msg.ShowWarning("Status Email Failed to Send")
				End If
			Case 6001 'send drop shipper notices
				msg.Clear()
				' A False result shows a warning and leaves the order unchanged.
				If MailServices.SendDropShipperNotices(thisOrder) = True Then
					msg.ShowOK("Drop Shipper Notices Sent")
				Else
					msg.ShowWarning("Drop Shipper notices were not sent. Please make sure the drop shipper has a valid email address.")
				End If

				'Order Printing Options
			Case 7000
				' The order ID is sent as the list parameter. The URL-encoded return URL lets the
				' print page come back to this order.
				Response.Redirect("orders_Packingslip.aspx?list=" & Me.OrderID & "&returnURL=" & Server.UrlEncode("orders_details.aspx?id=" & thisOrder.ID))
			Case 7001
				'Print Invoice
				Response.Redirect("orders_PrintInvoice.aspx?list=" & Me.OrderID & "&returnURL=" & Server.UrlEncode("orders_details.aspx?id=" & thisOrder.ID))
			Case 7002
				'Print Admin Receipt
				Response.Redirect("orders_PrintAdminOrderRecord.aspx?list=" & Me.OrderID & "&returnURL=" & Server.UrlEncode("orders_details.aspx?id=" & thisOrder.ID))
		End Select
	End Sub

	Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
		' Does the same as btnBack: both return to the order list.
		Response.Redirect("Orders_Default.aspx")
	End Sub

	Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBack.Click
		Response.Redirect("Orders_Default.aspx")
	End Sub

	' *********************************************************************************
	' Here are all of our page controls 
	' *********************************************************************************
	' *** Header ***
	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	''' <summary>
	''' These control fields are set from the page markup. Their names must match the control IDs in
	''' the markup, or they stay Nothing.
	''' </summary>
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
	' *** Customer Info. ***
	Protected WithEvents OrderNumberField As System.Web.UI.WebControls.Label
	Protected WithEvents UsernameField As System.Web.UI.WebControls.Label
	Protected WithEvents TimeOfOrderField As System.Web.UI.WebControls.Label
	Protected WithEvents GiftWrappingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents lblInstructions As System.Web.UI.WebControls.Label

	' Notes.
	Protected WithEvents dgNotes As System.Web.UI.WebControls.DataGrid
	' Totals
	Protected WithEvents SubTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents TaxTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents ShippingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents HandlingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents GrandTotalField As System.Web.UI.WebControls.Label
	' Payment 
	Protected WithEvents PaymentMethodField As System.Web.UI.WebControls.Label
	Protected WithEvents BillingAddressField As System.Web.UI.WebControls.Label
	Protected WithEvents CouponField As System.Web.UI.WebControls.Label
	' Shipping
	Protected WithEvents StatusField As System.Web.UI.WebControls.Label
	' General Controls
	Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
	' Repeater Controls
	Protected WithEvents PackageList As DataList
	Protected WithEvents NonPackageItems As DataGrid
	Protected WithEvents NewNoteField As System.Web.UI.WebControls.TextBox
	''' <summary>
	''' ImageButton1 runs the selected action from ActionList, and ImageButton2 returns to the order
	''' list.
	''' </summary>
	Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
	Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
	Protected WithEvents pnlGiftCertificates As System.Web.UI.WebControls.Panel
	Protected WithEvents dgGiftCertificates As System.Web.UI.WebControls.DataGrid
	Protected WithEvents lblShippingMethod As Label
	Protected WithEvents ActionList As System.Web.UI.WebControls.DropDownList
	Protected WithEvents btnNewNote As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnBack As System.Web.UI.WebControls.ImageButton

	Private Sub dgGiftCertificates_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgGiftCertificates.ItemDataBound
		' Skips header, footer and other non-data rows, which have no DataItem to read.
		If e.Item.ItemType <> ListItemType.Item And e.Item.ItemType <> ListItemType.AlternatingItem Then Exit Sub
		Try
			Dim gcCode As String = ""
			Dim Total As Decimal = 0
			Dim UsedTotal As Decimal = 0
			' Reads the CertificateID, Amount and AmountUsed columns from the table returned by
			' SelectByOrderID.
			gcCode = DataBinder.Eval(e.Item.DataItem, "CertificateID")
			Total = Convert.ToDecimal(DataBinder.Eval(e.Item.DataItem, "Amount"))
			UsedTotal = Convert.ToDecimal(DataBinder.Eval(e.Item.DataItem, "AmountUsed"))
			' Puts everything into cell 0 as three lines. For example, a certificate with amount
			' 50 and 20 used shows its code, then $50.00, then "Used: $20.00".
			e.Item.Cells(0).Text = gcCode
			e.Item.Cells(0).Text &= "<br>" & String.Format("{0:c}", Total)
			e.Item.Cells(0).Text &= "<br>Used: " & String.Format("{0:c}", UsedTotal)
		Catch ex As Exception
			' A failure shows its message, and the grid goes on binding the remaining rows.
			msg.ShowError(ex.Message)
		End Try
	End Sub


End Class
