' Admin page that loads one existing order by the id in the query string, shows its statuses,
' customer, billing address, totals, payment summary, packages and line items in editable
' controls, and writes the edits back. On each request with a positive OrderID, Page_Load fetches
' the order into thisOrder before any click handler runs, and on first load LoadOrderInfo fills
' the controls. The two ItemDataBound handlers fill each package and item row, and the package
' handler also rebuilds the package drop-down used when adding items. SaveOrderInfo re-reads the
' order, copies the edited values onto it through ParsePackages and ParseItems, recalculates,
' saves and reloads the display. OrderID and ReturnURL live in view state so postbacks keep them,
' and OnContinue leaves the page through IsLocalUrl.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Public Class orders_edit
	Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	''' <summary>
	''' Controls declared WithEvents are bound by ASP.NET to the markup elements with the same IDs;
	''' the Handles clauses further down rely on these exact names, so renaming one here means
	''' renaming it in the markup too.
	''' </summary>
	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
	Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
	Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
	''' <summary>
	''' The delete button's Click handler removes the whole order and then redirects away, so it
	''' depends on thisOrder having been loaded in Page_Load.
	''' </summary>
	Protected WithEvents btnDelete As MetaBuilders.WebControls.ConfirmedImageButton
	Protected WithEvents OrderDiscountsField As System.Web.UI.WebControls.TextBox
	Protected WithEvents lblOrderNumber As System.Web.UI.WebControls.Label
	Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
	Protected WithEvents lblTimeOfOrder As System.Web.UI.WebControls.Label
	Protected WithEvents UsernameField As System.Web.UI.WebControls.TextBox
	Protected WithEvents ShippingChargeField As System.Web.UI.WebControls.TextBox
	Protected WithEvents lstShippingMethod As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents PaymentMethodField As System.Web.UI.WebControls.Label
	Protected WithEvents SubTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents TaxTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents ShippingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents HandlingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents GiftWrappingTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents GrandTotalField As System.Web.UI.WebControls.Label
	Protected WithEvents btnPickUser As System.Web.UI.WebControls.ImageButton
	Protected WithEvents ShippingDiscountsField As System.Web.UI.WebControls.TextBox
	''' <summary>
	''' The billing address editor is filled by LoadFromAddress and read back by GetAsAddress in
	''' SaveOrderInfo.
	''' </summary>
	Protected WithEvents BillingAddress As AddressControlSmall
	''' <summary>
	''' The user picker is shown inside pnlBrowser; only its first selected user is used, by
	''' btnPickUser_Click.
	''' </summary>
	Protected WithEvents UserPicker1 As UserPicker
	Protected WithEvents StatusCodeField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents PaymentStatusField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents ShippingStatusField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents tblShipping As System.Web.UI.HtmlControls.HtmlTable
	Protected WithEvents SpecialInstructionsField As System.Web.UI.WebControls.TextBox
	Protected WithEvents btnCancelUser As System.Web.UI.WebControls.ImageButton
	Protected WithEvents pnlBrowser As System.Web.UI.WebControls.Panel
	Protected WithEvents btnBrowseForUser As System.Web.UI.WebControls.ImageButton
	''' <summary>
	''' Each package row is identified by the package ID in DataKeys, not by its position, both when
	''' binding and when parsing edits back.
	''' </summary>
	Protected WithEvents PackageList As System.Web.UI.WebControls.DataList
	''' <summary>
	''' Item rows are keyed by order item ID through DataKeys. ParseItems matches these keys against
	''' thisOrder.Items, so a row whose ID is not in the order is skipped.
	''' </summary>
	Protected WithEvents NonPackageItems As System.Web.UI.WebControls.DataGrid
	Protected WithEvents NewSKUField As System.Web.UI.WebControls.TextBox
	Protected WithEvents NewQtyField As System.Web.UI.WebControls.TextBox
	Protected WithEvents btnExpandAddItems As System.Web.UI.WebControls.ImageButton
	Protected WithEvents pnlAddItems As System.Web.UI.WebControls.Panel
	Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnCancelPickProduct As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnPickProduct As System.Web.UI.WebControls.ImageButton
	''' <summary>
	''' The product picker's first selected product value is copied into NewSKUField as the SKU to
	''' add.
	''' </summary>
	Protected WithEvents ProductPicker1 As ProductPicker
	''' <summary>
	''' Lists the order's packages as "ID - postal code" with the ID as the value. It is cleared in
	''' LoadOrderInfo and refilled during PackageList binding, and it is read when a shippable item
	''' is added.
	''' </summary>
	Protected WithEvents NewPackageField As System.Web.UI.WebControls.DropDownList

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	''' <summary>
	''' Order being edited. It is fetched in Page_Load on each request with a positive OrderID, and
	''' fetched again by LoadOrderInfo(True) and SaveOrderInfo, so handlers always work on the
	''' stored copy rather than on anything kept between postbacks.
	''' </summary>
	Private thisOrder As Core.Orders.Order

	''' <summary>
	''' Backed by view state so the id taken from the query string on first load survives postbacks.
	''' When nothing was stored, it returns 0, which Page_Load treats as "no order".
	''' </summary>
	Private Property OrderID() As Integer
		Get
			If ViewState("OrderID") <> Nothing Then Return CType(ViewState("OrderID"), Integer)
			Return 0
		End Get
		Set(ByVal Value As Integer)
			ViewState("OrderID") = Value
		End Set
	End Property

	''' <summary>
	''' Return address from the query string, kept in view state. It reads as "" when absent, which
	''' makes OnContinue fall back to the order details page.
	''' </summary>
	Private Property ReturnURL() As String
		Get
			If ViewState("ReturnURL") IsNot Nothing Then
				Return CType(ViewState("ReturnURL"), String)
			Else
				Return ""
			End If
		End Get
		Set(ByVal Value As String)
			ViewState("ReturnURL") = Value
		End Set
	End Property

	''' <summary>
	''' Checks permissions first, reads the query string only on the first request, then loads the
	''' order on every request so the postback handlers that run after Load can use thisOrder.
	''' </summary>
	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both permission checks run in turn, so the user needs both the inventory and the
		' order-editing permission to use this page.
		SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CheckInventory)
		SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.EditOrder)

		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

			' CInt throws on a non-numeric id, and no handler here catches it. A missing id leaves
			' OrderID at 0.
			If Request.Params("id") <> Nothing Then Me.OrderID = CInt(Request.Params("id"))
			If Request.Params("ReturnURL") <> Nothing Then Me.ReturnURL = Request.Params("ReturnURL")
		End If

		' This runs on postbacks too, so thisOrder is available to btnDelete_Click and
		' ImageButton2_Click, which use it directly.
		If OrderID > 0 Then thisOrder = Core.OrderServices.GetExistingOrder(OrderID)

		' The controls are filled only on the first request; on postbacks they keep the posted
		' values until a handler reloads them.
		If Not Page.IsPostBack Then
			If OrderID > 0 Then
				Try
					' Any exception from loading is shown in the message control instead of ending
					' the request.
					LoadOrderInfo(False)
				Catch ex As Exception
					msg.ShowException(ex)
				End Try
			Else
				msg.ShowError("No Order ID to Load!")
			End If
		End If
	End Sub

	''' <summary>
	''' Copies thisOrder into the page controls and rebinds the package list and the item grid. Pass
	''' True to re-read the order first, as after a save. Nothing happens when no order was found.
	''' </summary>
	Private Sub LoadOrderInfo(ByVal refresh As Boolean)
		Dim total As Decimal

		' Without refresh it reuses the order already fetched in Page_Load.
		If refresh Then thisOrder = Core.OrderServices.GetExistingOrder(OrderID)

		If thisOrder IsNot Nothing Then
			'Clear Dropdown For Package Lookup control
			NewPackageField.Items.Clear()

			' The drop-down must be emptied before PackageList is rebound below, because
			' PackageList_ItemDataBound appends one entry per package it binds.
			lblOrderNumber.Text = thisOrder.CompletedOrderID

			'status codes
			Me.StatusCodeField.SelectByValue(CStr(thisOrder.StatusCode))
			Me.PaymentStatusField.SelectByValue(CStr(thisOrder.PaymentStatus))
			Me.ShippingStatusField.SelectByValue(CStr(thisOrder.ShippingStatus))
			Me.UsernameField.Text = thisOrder.UserName

			'billing address
			Me.BillingAddress.LoadFromAddress(thisOrder.BillingAddress)
			lblTimeOfOrder.Text = CStr(thisOrder.TimeOfOrder)

			'totals
			Me.GrandTotalField.Text = String.Format("{0:c}", thisOrder.GrandTotal)
			' The subtotal is shown with order discounts added back. For example, a SubTotal of
			' 90.00 with OrderDiscountsTotal 10.00 displays $100.00, while the discount itself
			' appears separately in OrderDiscountsField.
			total = thisOrder.SubTotal + thisOrder.OrderDiscountsTotal
			Me.SubTotalField.Text = String.Format("{0:c}", total)
			Me.TaxTotalField.Text = String.Format("{0:c}", thisOrder.TaxTotal)
			' Shipping is likewise shown before its discount: a ShippingTotal of 8.00 plus
			' ShippingDiscountsTotal 2.00 displays $10.00.
			total = thisOrder.ShippingTotal + thisOrder.ShippingDiscountsTotal
			Me.ShippingTotalField.Text = String.Format("{0:c}", total)
			Me.HandlingTotalField.Text = String.Format("{0:c}", thisOrder.HandlingFee)
			Me.GiftWrappingTotalField.Text = String.Format("{0:c}", thisOrder.GiftWrapCharge)

			'discounts
			OrderDiscountsField.Text = CStr(thisOrder.OrderDiscountsTotal)
			ShippingDiscountsField.Text = CStr(thisOrder.ShippingDiscountsTotal)

			'comments
			SpecialInstructionsField.Text = thisOrder.Instructions

			' Builds the payment summary from the totals set on thisOrder, so it must run while
			' thisOrder is not Nothing.
			LoadPaymentInformation()

			'items that are not grouped in packages
			If thisOrder.Items IsNot Nothing Then
				' Binding raises NonPackageItems_ItemDataBound for each row, and that handler
				' fetches each item again by its key.
				NonPackageItems.DataSource = thisOrder.Items
				NonPackageItems.DataBind()
			End If

			'packages
			If thisOrder.Packages IsNot Nothing Then
				' Binding raises PackageList_ItemDataBound, which also fills NewPackageField.
				PackageList.DataSource = thisOrder.Packages
				PackageList.DataBind()
			End If
		End If
	End Sub

	''' <summary>
	''' Builds an HTML table summarizing payment and puts it into a Label as raw markup. One
	''' optional row describes the payment method, followed by rows for Total, Received, Refunded
	''' and Remaining.
	''' </summary>
	Private Sub LoadPaymentInformation()
		Dim paymentIndex As Integer
		Dim sb As New Text.StringBuilder
		Dim totalToPay As Decimal = thisOrder.GrandTotal
		Dim totalAuthorized As Decimal = thisOrder.PaymentTotalAuthorized
		Dim totalReceived As Decimal = thisOrder.PaymentTotalRecieved
		Dim totalRefunded As Decimal = thisOrder.PaymentTotalRefunded
		' Remaining counts refunds as owed again. For example, a total of 100.00 with 60.00
		' received and 10.00 refunded gives (100 - 60) + 10 = 50.00.
		Dim remainingAmount As Decimal = (totalToPay - totalReceived) + totalRefunded

		sb.Append("<table border=""0"" cellspacing=""0"" cellpadding=""1"" width=""100%"">")

		' The method row appears only when the returned index is non-negative and inside the
		' Payments array; otherwise the table starts at the Total row.
		paymentIndex = Core.OrderServices.FindPaymentMethodIndex(thisOrder)

		If paymentIndex >= 0 AndAlso thisOrder.Payments.Length > paymentIndex Then
			sb.Append("<tr><td class=""BVSmallText"" colspan=""2"">")
			' Card payments show the card brand, the last four digits and the authorized amount.
			' Every other method shows "Pay By:" with its translated name.
			Select Case thisOrder.Payments(paymentIndex).PaymentMethod
				Case Interfaces.PaymentMethod.CreditCard
					Select Case thisOrder.Payments(paymentIndex).CreditCardType
						Case Interfaces.CreditCardType.Amex
							sb.Append("Amex ")
						Case Interfaces.CreditCardType.Diners
							sb.Append("Diner's Club ")
						Case Interfaces.CreditCardType.Discover
							sb.Append("Discover ")
						Case Interfaces.CreditCardType.JCB
							sb.Append("JCB ")
						Case Interfaces.CreditCardType.Mastercard
							sb.Append("Mastercard ")
						Case Interfaces.CreditCardType.Visa
							sb.Append("Visa ")
					End Select
					' The last four digits are shown only when the stored number is longer than 14
					' characters. A 16-digit number ending 1234 adds "1234 "; a shorter or masked
					' value adds nothing.
					If thisOrder.Payments(paymentIndex).CreditCardNumber.Length > 14 Then sb.Append(thisOrder.Payments(paymentIndex).CreditCardNumber.Substring(thisOrder.Payments(paymentIndex).CreditCardNumber.Length - 4, 4) & " ")
					sb.Append("</td></tr><tr><td class=""BVSmallText"" align=""left"">")
					sb.Append("Authorized for: ")
					sb.Append("</td><td class=""BVSmallText"" align=""right"">")
					sb.Append(String.Format("{0:c}", totalAuthorized))
				Case Else
					sb.Append("Pay By: ")
					sb.Append(Core.OrderServices.TranslatePaymentMethodCodeToString(thisOrder.Payments(paymentIndex).PaymentMethod))
			End Select
			sb.Append("</td></tr>")
		End If
		sb.Append("<tr><td class=""BVSmallText"" align=""left"">Total:</td><td class=""BVSmallText"" align=""right"">")
		sb.Append(String.Format("{0:c}", totalToPay))
		sb.Append("</td></tr>")
		sb.Append("<tr><td class=""BVSmallText"" align=""left"">Received:</td><td class=""BVSmallText"" align=""right"">")
		sb.Append(String.Format("{0:c}", totalReceived))
		sb.Append("</td></tr>")
		sb.Append("<tr><td class=""BVSmallText"" align=""left"">Refunded:</td><td class=""BVSmallText"" align=""right"">")
		sb.Append(String.Format("{0:c}", totalRefunded))
		sb.Append("</td></tr>")
		sb.Append("<tr><td colspan=""2""><hr></td></tr>")
		sb.Append("<tr><td class=""BVSmallText"" align=""left"">Remaining:</td><td class=""BVSmallText"" align=""right"">")
		sb.Append(String.Format("{0:c}", remainingAmount))
		sb.Append("</td></tr>")

		sb.Append("</table>")
		PaymentMethodField.Text = ""
		PaymentMethodField.Text = sb.ToString
	End Sub

	''' <summary>
	''' Deletes the order that Page_Load loaded. On success it redirects to the order list; on
	''' failure the user stays here with an error.
	''' </summary>
	Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
		' Clears earlier messages so only this outcome is shown.
		msg.Clear()
		If Core.OrderServices.DeleteOrder(thisOrder) Then
			' everything worked, now return to the list page
			Response.Redirect("orders_default.aspx")
		Else
			' couldn't delete
			msg.ShowError("Couldn't Delete Order!")
		End If
	End Sub

	''' <summary>
	''' Leaves without saving; what is typed into the controls is discarded.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		OnContinue()
	End Sub

	''' <summary>
	''' Saves and then leaves through OnContinue. If SaveOrderInfo throws, for instance on
	''' unparsable numbers, the redirect never happens.
	''' </summary>
	Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
		SaveOrderInfo()
		OnContinue()
	End Sub

	''' <summary>
	''' Saves the edits and stays on the page, so the recalculated totals are displayed.
	''' </summary>
	Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
		'Save and recalculate
		SaveOrderInfo()
		' SaveOrderInfo already ends with a refreshed load; this call fetches and displays the
		' order once more.
		LoadOrderInfo(True)
	End Sub

	''' <summary>
	''' Fills one package row: its ID label, the shipping-method list, the charge, the ship-to
	''' address, the track-by choice and the tracking number. It also adds the package to
	''' NewPackageField if it is not already there. The package is looked up again by its DataKeys
	''' ID instead of using the bound object.
	''' </summary>
	Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
		Dim pKey As String
		Dim thisPackage As Core.Shipping.Package
		Dim lblPackageID As Label
		Dim ddlFound As Boolean
		Dim dSP As TorriTra.WebControls.SelectDropDownList
		Dim txtSC As TextBox
		Dim ShipToAddress As AddressControlSmall
		Dim trackByField As TorriTra.WebControls.SelectDropDownList
		Dim trackingNumberField As TextBox

		' Header, footer and separator rows have no data key, so only data rows are processed.
		If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
			pKey = CType(PackageList.DataKeys.Item(e.Item.ItemIndex), String)
			thisPackage = Core.ShippingServices.Packages.GetPackageByID(CInt(pKey))
			If thisPackage IsNot Nothing Then
				lblPackageID = CType(e.Item.FindControl("PackageIDField"), Label)
				If lblPackageID IsNot Nothing Then
					lblPackageID.Text = CStr(thisPackage.ID)
				End If
				ddlFound = False
				' Linear search to avoid adding the same package ID twice when the list is rebound
				' without first being cleared. Values are compared as numbers.
				For i As Integer = 0 To NewPackageField.Items.Count - 1
					If CDbl(NewPackageField.Items(i).Value) = thisPackage.ID Then
						ddlFound = True
						Exit For
					End If
				Next i
				If Not ddlFound Then
					' The item text is "ID - postal code" of the destination, for example "12 -
					' 90210", and the value is just the ID.
					NewPackageField.Items.Add(New ListItem(CStr(thisPackage.ID) & " - " & thisPackage.DestinationAddress.PostalCode, CStr(thisPackage.ID)))
				End If
				'Pull Shipping Methods
				dSP = CType(e.Item.FindControl("lstShippingMethod"), TorriTra.WebControls.SelectDropDownList)

				' The method list is rebound on every package row, then set to this package's
				' stored service code.
				If dSP IsNot Nothing Then
					dSP.DataSource = Core.ShippingServices.GetAllShippingMethods
					dSP.DataTextField = "Name"
					dSP.DataValueField = "ID"
					dSP.DataBind()
					dSP.SelectByValue(thisPackage.ShippingServiceCode)
				End If
				txtSC = CType(e.Item.FindControl("ShippingChargeField"), TextBox)
				If txtSC IsNot Nothing Then
					' Written as plain text so ParsePackages can read it back with CDec.
					txtSC.Text = CStr(thisPackage.ShippingCost)
				End If
				ShipToAddress = CType(e.Item.FindControl("ShipToAddress"), AddressControlSmall)
				If ShipToAddress IsNot Nothing Then
					ShipToAddress.LoadFromAddress(thisPackage.DestinationAddress)
				End If
				trackByField = CType(e.Item.FindControl("TrackByField"), TorriTra.WebControls.SelectDropDownList)
				' Maps the package's shipping type onto one of four track-by values, "0", "1", "2"
				' or "3", grouped by the carrier-family prefix in the enum names. Flat-rate,
				' weight, order-total, custom, free and in-store types, and any type not listed,
				' select "3". ParsePackages applies the reverse mapping when saving.
				If trackByField IsNot Nothing Then
					Select Case thisPackage.ShippingType
						Case Core.Shipping.ShippingMethodType2.FlatRatePerItem
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.FlatRatePerOrder
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.FlatRate
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.ByWeight
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.ByOrderTotal
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.USPSBoundPrintedMatter
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSExpressMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSExpressMailFlatRate
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSFirstClass
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSFirstClassLetter
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSFirstClassParcel
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSGlobalExpressMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSGlobalPriorityMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSLibraryMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSMediaMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSParcelPost
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSPriorityMail
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSPriorityMailFlatRateBox
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSPriorityMailFlatRateEnvelope
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.USPSCustomMailFlats
							trackByField.SelectByValue("1")
						Case Core.Shipping.ShippingMethodType2.Custom
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.FreeShipping
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.InStorePickup
							trackByField.SelectByValue("3")
						Case Core.Shipping.ShippingMethodType2.UPSGround
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundCA
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundForward
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundGF
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundGFDropoff
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundHazmat
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundResidential
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundResidentialCA
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundResidentialDropoff
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundResidentialGF
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSGroundResidentialGFDropoff
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSStandard
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSStandardDropoff
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSStandardGF
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSStandardGFDropoff
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPS2DayAM
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPS3DaySelect
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSNextDayAir
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.UPSNextDayAirSaver
							trackByField.SelectByValue("0")
						Case Core.Shipping.ShippingMethodType2.FedexGround
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexGroundHomeDelivery
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEvening
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexGroundHomeDeliveryEveningNationwide
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexGroundHomeDeliveryNationwide
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexGroundNationwide
							trackByField.SelectByValue("2")
						Case Core.Shipping.ShippingMethodType2.FedexPriorityOvernight
							trackByField.SelectByValue("2")
						Case Else
							trackByField.SelectByValue("3")
					End Select
				End If
				trackingNumberField = CType(e.Item.FindControl("TrackingNumberField"), TextBox)
				If trackingNumberField IsNot Nothing Then
					trackingNumberField.Text = thisPackage.TrackingNumber
				End If
			End If

			' Releases the reference before the next row; each row fetches its own package.
			thisPackage = Nothing
		End If
	End Sub

	''' <summary>
	''' Redirects to ReturnURL only when it is non-empty and passes IsLocalUrl. Otherwise it goes to
	''' the details page for this order, for example "Orders_details.aspx?id=42".
	''' </summary>
	Private Sub OnContinue()
		If Me.ReturnURL.Length > 0 AndAlso IsLocalUrl(Me.ReturnURL) Then
			Response.Redirect(Me.ReturnURL)
		Else
			Response.Redirect("Orders_details.aspx?id=" & OrderID)
		End If
	End Sub

	''' <summary>
	''' Decides whether a return address may be followed. It rejects null, blank or
	''' control-character input and anything starting with "//" once backslashes are read as
	''' slashes. It accepts paths with no scheme, and it accepts absolute addresses only when they
	''' are http or https and on the same host as the current request.
	''' </summary>
	Private Function IsLocalUrl(ByVal url As String) As Boolean
		If url Is Nothing Then Return False
		Dim s As String = url.Trim()
		If s.Length = 0 Then Return False
		For Each c As Char In s
			' Codes below 32 and 127 are control characters, and any of them anywhere rejects the
			' whole string.
			If AscW(c) < 32 OrElse AscW(c) = 127 Then Return False
		Next
		' Backslashes are turned into forward slashes first, so "\\host\x" is caught by the "//"
		' test just like "//host/x".
		s = s.Replace("\"c, "/"c)
		If s.StartsWith("//") Then Return False
		Dim colonIndex As Integer = s.IndexOf(":"c)
		Dim delimIndex As Integer = s.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
		' A colon counts as a scheme only when it comes before the first "/", "?" or "#".
		' "x.aspx?t=1:2" is therefore treated as relative and accepted, while "mailto:a" must
		' parse as an absolute Uri.
		If colonIndex >= 0 AndAlso (delimIndex < 0 OrElse colonIndex < delimIndex) Then
			Try
				Dim target As New Uri(s)
				If target.Scheme <> Uri.UriSchemeHttp AndAlso target.Scheme <> Uri.UriSchemeHttps Then Return False
				Return String.Compare(target.Host, Request.Url.Host, True) = 0
			Catch ex As UriFormatException
				Return False
			End Try
		End If
		' Reached only by relative addresses such as "/admin/orders.aspx" or "page.aspx".
		Return True
	End Function

	''' <summary>
	''' Puts the first selected user's name into UsernameField and hides the picker. When nothing is
	''' selected, or the user is not found, the field is left unchanged.
	''' </summary>
	Private Sub btnPickUser_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPickUser.Click
		Dim userDetails As TorriTra.IXNOTRO.Core.Membership.UserAccount
		If UserPicker1.SelectedUsers.Count > 0 Then
			userDetails = Core.MembershipServices.GetUserByID(CInt(UserPicker1.SelectedUsers.Item(0)))
			If userDetails IsNot Nothing Then
				UsernameField.Text = userDetails.UserName
			End If
		End If
		pnlBrowser.Visible = False
	End Sub

	''' <summary>
	''' Toggles the user picker panel open or closed on each click.
	''' </summary>
	Private Sub btnBrowseForUser_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBrowseForUser.Click
		If pnlBrowser.Visible = False Then
			' we're going to show the browser
			pnlBrowser.Visible = True
		Else
			' we were showing the browser
			pnlBrowser.Visible = False
		End If
	End Sub

	Private Sub btnCancelUser_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelUser.Click
		pnlBrowser.Visible = False
	End Sub

	''' <summary>
	''' Fills one item row from a fresh lookup by its data key. Cell 0 holds the display SKU, cell 1
	''' the name, description and package note, and cell 5 the line total; the text boxes in between
	''' get the quantities and price.
	''' </summary>
	Private Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
		Dim pKey As String
		Dim thisItem As Core.Orders.OrderItem
		Dim QtyField As TextBox
		Dim QtyShippedField As TextBox
		Dim QtyReturnedField As TextBox
		Dim AdjustedPriceField As TextBox
		Dim tempString As String
		If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
			pKey = CType(CType(sender, DataGrid).DataKeys.Item(e.Item.ItemIndex), String)
			thisItem = Core.OrderServices.OrderItems.GetByID(CInt(pKey))
			If thisItem IsNot Nothing Then
				e.Item.Cells(0).Text = Core.OrderServices.OrderItems.GetDisplaySKUForItem(thisItem)
				tempString = thisItem.DisplayName
				' Builds cell 1 as HTML. For example, "Widget" with description "Blue" in package
				' 7 gives "Widget<br>Blue<br>Package ID: 7", and an item with package 0 ends with
				' "<br>Non-Shipping".
				If thisItem.DisplayDescription.Trim.Length > 0 Then tempString &= "<br>" & thisItem.DisplayDescription
				If thisItem.PackageID > 0 Then
					tempString &= "<br>Package ID: " & thisItem.PackageID
				Else
					tempString &= "<br>Non-Shipping"
				End If

				e.Item.Cells(1).Text = tempString
				QtyField = CType(e.Item.FindControl("QtyField"), TextBox)
				QtyShippedField = CType(e.Item.FindControl("QtyShippedField"), TextBox)
				QtyReturnedField = CType(e.Item.FindControl("QtyReturnedField"), TextBox)
				AdjustedPriceField = CType(e.Item.FindControl("AdjustedPriceField"), TextBox)

				If QtyField IsNot Nothing Then QtyField.Text = CStr(thisItem.Qty)
				If QtyShippedField IsNot Nothing Then
					' Non-shipping items hide the shipped box but still fill it; ParseItems
					' ignores it for those items anyway.
					If thisItem.NonShipping Then QtyShippedField.Visible = False
					QtyShippedField.Text = CStr(thisItem.QtyShipped)
				End If
				If QtyReturnedField IsNot Nothing Then
					QtyReturnedField.Text = CStr(thisItem.QtyReturned)
				End If
				If AdjustedPriceField IsNot Nothing Then
					AdjustedPriceField.Text = CStr(thisItem.AdjustedSitePrice)
				End If
				' The line total is shown formatted as currency in cell 5, and it is not read back
				' when saving.
				e.Item.Cells(5).Text = String.Format("{0:c}", thisItem.LineTotal)
			End If
			thisItem = Nothing
		End If
	End Sub

	''' <summary>
	''' Deletes the row's item if it still exists, then saves the rest of the form and reloads, so
	''' other pending edits are kept and the totals are recalculated.
	''' </summary>
	Private Sub NonPackageItems_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles NonPackageItems.DeleteCommand
		Dim pKey As Integer
		Dim thisItem As Core.Orders.OrderItem
		pKey = CInt(NonPackageItems.DataKeys.Item(e.Item.ItemIndex))
		thisItem = Core.OrderServices.OrderItems.GetByID(pKey)
		If thisItem IsNot Nothing Then
			Core.OrderServices.OrderItems.Delete(pKey, True)
		End If
		' SaveOrderInfo re-reads the order, so the deleted item is no longer in its Items when
		' ParseItems matches the remaining rows.
		SaveOrderInfo()
		LoadOrderInfo(True)
	End Sub

	''' <summary>
	''' Toggles the add-items panel open or closed on each click.
	''' </summary>
	Private Sub btnExpandAddItems_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExpandAddItems.Click
		If pnlAddItems.Visible Then
			pnlAddItems.Visible = False
		Else
			pnlAddItems.Visible = True
		End If
	End Sub

	Private Sub btnCancelPickProduct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelPickProduct.Click
		pnlAddItems.Visible = False
	End Sub

	''' <summary>
	''' Copies the first selected product value into the SKU box, which ImageButton2_Click later
	''' looks up as a SKU. The panel closes in either case.
	''' </summary>
	Private Sub btnPickProduct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPickProduct.Click
		If ProductPicker1.SelectedProducts.Count > 0 Then
			NewSKUField.Text = CStr(ProductPicker1.SelectedProducts.Item(0))

		End If
		pnlAddItems.Visible = False
	End Sub

	''' <summary>
	''' Adds a new line item built from the product whose SKU was typed, priced through the pricing
	''' pipeline. It then saves and reloads so the totals include the new line. NewQtyField must
	''' hold a whole number, or the Parse calls below throw.
	''' </summary>
	Private Sub ImageButton2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
		'Add Item
		Dim newItem As New Core.Orders.OrderItem
		Dim pd As Core.Catalog.Product
		' The SKU is trimmed before lookup. When no product matches, the else branch shows a
		' warning with the SKU HTML-encoded.
		pd = Core.CatalogServices.Products.GetProductHeavy(NewSKUField.Text.Trim, True)
		Core.Pipelines.ProductPricingPipeline.Run(pd)
		If pd IsNot Nothing Then
			newItem.ProductID = pd.ID
			newItem.AdjustedSitePrice = pd.SitePrice
			newItem.DisplayDescription = ""
			newItem.DisplayName = pd.ProductName
			newItem.DropShipAddressID = Nothing
			newItem.DropShipMode = Interfaces.DropShipMode.StoreShipsToCustomer
			newItem.GiftWrap = False
			newItem.GiftWrapAllowed = pd.GiftWrapAllowed
			newItem.GiftWrapMessage = ""
			newItem.LineTaxTotal = 0
			' The line total is price times quantity, for example 12.50 × 3 = 37.50. Tax is left
			' at 0 for the recalculation triggered through SaveOrderInfo.
			newItem.LineTotal = pd.SitePrice * Decimal.Parse(NewQtyField.Text)
			newItem.MinimumQty = pd.MinimumQty
			newItem.OrderID = Me.thisOrder.ID
			newItem.OriginalBasePrice = pd.SitePrice
			newItem.Qty = Integer.Parse(NewQtyField.Text)
			newItem.QtyShipped = 0
			newItem.QtyReturned = 0
			newItem.ShippingCost = 0
			newItem.ShipSeparately = pd.ShipSeparately
			newItem.SiteCost = pd.SiteCost
			newItem.SitePrice = pd.SitePrice
			newItem.StatusCode = Core.Orders.OrderItemStatusCode.AwaitingProcessing
			newItem.StatusCodeAsInteger = CInt(Core.Orders.OrderItemStatusCode.AwaitingProcessing)
			newItem.StatusName = "In Process"
			newItem.TaxClass = pd.TaxClass
			newItem.TaxExempt = pd.TaxExempt
			' The key is set to "0" here, so the inventory step below uses the per-product
			' adjustment unless AddItemToOrder gives the item a different key.
			newItem.InventoryKey = "0"
			' Non-shipping products go to package 0. Other products go to the package chosen in
			' NewPackageField, which needs at least one entry, since CInt of an empty selection
			' throws.
			If pd.NonShipping Then
				newItem.NonShipping = True
				newItem.PackageID = 0
			Else
				newItem.NonShipping = False
				newItem.PackageID = CInt(NewPackageField.SelectedValue)
			End If

			Core.OrderServices.AddItemToOrder(newItem, Me.OrderID)
			' Stock is lowered by the added quantity only when this setting is true. For example,
			' adding 3 passes -3.
			If WebAppSettings.DisableStrictInventory Then
				If newItem.InventoryKey <> "0" Then
					Core.CatalogServices.ProductInventory.AdjustProductKeyInventory(pd.ID, newItem.InventoryKey, (-1) * newItem.Qty)
				Else
					Core.CatalogServices.ProductInventory.AdjustProductInventory(pd.ID, (-1) * newItem.Qty)
				End If
			End If
			' Saves the posted form too, so other edits on the page are applied together with the
			' new item.
			SaveOrderInfo()
			LoadOrderInfo(True)
		Else
			msg.ShowWarning("No product with SKU " & Server.HtmlEncode(NewSKUField.Text) & " was found.")
		End If
	End Sub

	''' <summary>
	''' Applies every editable field to a freshly read copy of the order, recalculates it, saves it
	''' and refreshes the display. Callers must have a valid OrderID, since the status comparison
	''' below dereferences the fetched order. Non-numeric discount text makes Decimal.Parse throw
	''' before anything is saved.
	''' </summary>
	Private Sub SaveOrderInfo()
		Dim billingAddressID As Integer
		Dim billingAddressFaxNumber As String
		Dim billingAddressWebSiteURL As String
		thisOrder = Core.OrderServices.GetExistingOrder(OrderID)
		' Status changes to or from cart, cancelled or void only produce a warning. The new status
		' is applied in either case, and inventory is not adjusted for it here.
		If thisOrder.StatusCode <> CInt(StatusCodeField.SelectedValue) Then
			Select Case thisOrder.StatusCode
				Case Core.Orders.OrderStatusCode.Cart, Core.Orders.OrderStatusCode.Cancelled, Core.Orders.OrderStatusCode.Void
					'changing from void/cancelled/cart is not safe because we don't know how many times this order was voided/cancelled and then resurrected. Thusly it is unknown direction to reduce inventory levels.
					msg.ShowWarning("It appears that you have changed the order status FROM void,cancelled, or cart. This will not automatically adjust inventory levels and is not recommended. For best results let the system automatically adjust the Order Status Code field.")
				Case Else
					Select Case CType(CInt(StatusCodeField.SelectedValue), Core.Orders.OrderStatusCode)
						Case Core.Orders.OrderStatusCode.Cart, Core.Orders.OrderStatusCode.Cancelled, Core.Orders.OrderStatusCode.Void
							msg.ShowWarning("When cancelling or voiding orders the inventory levels are not automatically updated on this page. Use the VOID ORDER button on the Order Manager page or add/remove line items from the order and let the system automatically adjust the order status for best results.")
					End Select
			End Select

		End If
		' The drop-down values are the integer codes of the status enums, so each is converted
		' with CInt and then cast.
		thisOrder.StatusCode = CType(CInt(StatusCodeField.SelectedValue), Core.Orders.OrderStatusCode)
		thisOrder.PaymentStatus = CType(CInt(PaymentStatusField.SelectedValue), Core.Orders.OrderPaymentStatus)
		thisOrder.ShippingStatus = CType(CInt(ShippingStatusField.SelectedValue), Core.Orders.OrderShippingStatus)

		thisOrder.UserName = UsernameField.Text.Trim
		'also find the user id, if any...
		Dim tempUser As TorriTra.IXNOTRO.Core.Membership.UserAccount
		' The typed name is looked up as an e-mail address. When no account matches, UserID keeps
		' its previous value.
		tempUser = Core.MembershipServices.GetUserByEmail(thisOrder.UserName)
		If tempUser IsNot Nothing Then
			thisOrder.UserID = tempUser.ID
		End If
		tempUser = Nothing

		'Save These Prior to saving addresses....
		billingAddressID = thisOrder.BillingAddress.ID
		billingAddressFaxNumber = thisOrder.BillingAddress.FaxNumber
		billingAddressWebSiteURL = thisOrder.BillingAddress.WebSiteURL

		thisOrder.BillingAddress = BillingAddress.GetAsAddress
		thisOrder.BillingAddress.ID = billingAddressID
		thisOrder.BillingAddress.FaxNumber = billingAddressFaxNumber
		thisOrder.BillingAddress.WebSiteURL = billingAddressWebSiteURL

		' Packages are parsed before the items and before Calculate, so edited shipping charges
		' are included in the new totals.
		ParsePackages(thisOrder)

		thisOrder.OrderDiscountsTotal = Decimal.Parse(OrderDiscountsField.Text)
		thisOrder.ShippingDiscountsTotal = Decimal.Parse(ShippingDiscountsField.Text)

		thisOrder.Instructions = SpecialInstructionsField.Text

		' ParseItems also adjusts inventory for every quantity change it finds.
		ParseItems(thisOrder)

		' The order is recalculated before saving, so the stored totals match the edited items,
		' discounts and packages.
		thisOrder.Calculate()
		Core.OrderServices.SaveOrder(thisOrder)
		LoadOrderInfo(True)
	End Sub

	''' <summary>
	''' Reads each package row back into a freshly fetched Package and swaps it into o.Packages at
	''' the entry with the same ID. A package not present in o.Packages is edited but not attached.
	''' </summary>
	Private Sub ParsePackages(ByRef o As Core.Orders.Order)
		Dim pki As System.Web.UI.WebControls.DataListItem
		Dim pKey As Integer
		Dim thisPackage As Core.Shipping.Package
		Dim sSM As TorriTra.WebControls.SelectDropDownList
		Dim txtSC As TextBox
		Dim ShipToAddress As AddressControlSmall
		Dim trackByField As TorriTra.WebControls.SelectDropDownList
		Dim trackingNumberField As TextBox

		Dim tempPhone As String
		Dim tempWeb As String
		Dim tempID As Object
		Dim i As Integer
		Dim shipType As Object
		For Each pki In PackageList.Items
			If pki.ItemType = ListItemType.AlternatingItem Or pki.ItemType = ListItemType.Item Then
				pKey = CInt(PackageList.DataKeys.Item(pki.ItemIndex))
				thisPackage = Core.ShippingServices.Packages.GetPackageByID(pKey)

				If thisPackage IsNot Nothing Then
					sSM = CType(pki.FindControl("lstShippingMethod"), TorriTra.WebControls.SelectDropDownList)
					If sSM IsNot Nothing Then
						thisPackage.ShippingServiceCode = sSM.SelectedValue
						thisPackage.ShippingMethodName = sSM.SelectedItem.Text
					End If

					txtSC = CType(pki.FindControl("ShippingChargeField"), TextBox)
					If txtSC IsNot Nothing Then
						' CDec throws on an empty or non-numeric charge.
						thisPackage.ShippingCost = CDec(txtSC.Text)
					End If
					ShipToAddress = CType(pki.FindControl("ShipToAddress"), AddressControlSmall)
					If ShipToAddress IsNot Nothing Then
						' The ID, fax and web site of the stored destination are kept across the
						' replacement, in the same way as the billing address in SaveOrderInfo.
						tempID = thisPackage.DestinationAddress.ID
						tempPhone = thisPackage.DestinationAddress.FaxNumber
						tempWeb = thisPackage.DestinationAddress.WebSiteURL
						thisPackage.DestinationAddress = ShipToAddress.GetAsAddress
						thisPackage.DestinationAddress.ID = CInt(tempID)
						thisPackage.DestinationAddress.FaxNumber = tempPhone
						thisPackage.DestinationAddress.WebSiteURL = tempWeb
					End If
					trackByField = CType(pki.FindControl("TrackByField"), TorriTra.WebControls.SelectDropDownList)
					' Reverses the mapping from PackageList_ItemDataBound. For "0", "1" and "2",
					' the current type is kept if it already lies in 2200–2299, 2100–2199 or
					' 2300–2399 respectively; otherwise it becomes 2200, 2111 or 2300. For
					' example, a type of 2210 with "2" selected becomes 2300. Choosing "3" always
					' sets the type to 0.
					If trackByField IsNot Nothing Then
						shipType = Convert.ToInt32(thisPackage.ShippingType)
						Select Case trackByField.SelectedValue
							Case 0 ' United Parcel Service
								If shipType < 2200 Or shipType > 2299 Then thisPackage.ShippingType = 2200
							Case 1 'United States Postal Service
								If shipType < 2100 Or shipType > 2199 Then thisPackage.ShippingType = 2111
							Case 2 'Fedex
								If shipType < 2300 Or shipType > 2399 Then thisPackage.ShippingType = 2300
							Case 3 'Free Shipping
								thisPackage.ShippingType = 0
						End Select
					End If
					trackingNumberField = CType(pki.FindControl("TrackingNumberField"), TextBox)
					If trackingNumberField IsNot Nothing Then
						thisPackage.TrackingNumber = trackingNumberField.Text
					End If

					' o arrives ByRef, but the change is made by replacing an element of its
					' Packages array, which SaveOrderInfo then saves.
					If (o.Packages Is Nothing) = False Then
						For i = 0 To o.Packages.Length - 1
							If o.Packages(i).ID = pKey Then
								o.Packages(i) = thisPackage
								Exit For
							End If
						Next
					End If
				End If

			End If
		Next
	End Sub

	''' <summary>
	''' Copies quantity, shipped, returned and adjusted price from each grid row onto the matching
	''' entry of o.Items, found by ID. Inventory is adjusted by the quantity difference as it goes,
	''' even before the order is saved. Every box must hold a number, since Integer.Parse and
	''' Decimal.Parse throw on anything else.
	''' </summary>
	Private Sub ParseItems(ByRef o As Core.Orders.Order)
		'get items
		Dim pki As System.Web.UI.WebControls.DataGridItem
		Dim pKey As Integer
		Dim i As Integer
		Dim AdjustedPriceField As TextBox
		Dim QtyHolderField As TextBox
		Dim QtyShippedField As TextBox
		Dim QtyReturnedField As TextBox
		Dim QtyChange As Integer
		Dim tmpQty As Object
		For Each pki In NonPackageItems.Items
			If pki.ItemType = ListItemType.AlternatingItem Or pki.ItemType = ListItemType.Item Then
				pKey = 0
				pKey = CInt(NonPackageItems.DataKeys.Item(pki.ItemIndex))
				' This loop assumes o.Items is not Nothing whenever the grid has rows.
				For i = 0 To o.Items.Length - 1
					If o.Items(i).ID = pKey Then
						QtyHolderField = CType(pki.FindControl("QtyField"), TextBox)
						QtyShippedField = CType(pki.FindControl("QtyShippedField"), TextBox)
						QtyReturnedField = CType(pki.FindControl("QtyReturnedField"), TextBox)
						AdjustedPriceField = CType(pki.FindControl("AdjustedPriceField"), TextBox)
						If QtyHolderField IsNot Nothing Then
							tmpQty = o.Items(i).Qty
							o.Items(i).Qty = Integer.Parse(QtyHolderField.Text)
							' The change is old minus new. Lowering the quantity from 5 to 3
							' passes +2, returning stock, while raising it from 3 to 5 passes -2.
							' An unchanged quantity passes 0.
							QtyChange = tmpQty - o.Items(i).Qty
							If o.Items(i).InventoryKey <> "0" Then
								Core.CatalogServices.ProductInventory.AdjustProductKeyInventory(o.Items(i).ProductID, o.Items(i).InventoryKey, QtyChange)
							Else
								Core.CatalogServices.ProductInventory.AdjustProductInventory(o.Items(i).ProductID, QtyChange)
							End If
						End If
						If QtyShippedField IsNot Nothing Then
							' Shipped quantities are ignored for non-shipping items.
							If Not o.Items(i).NonShipping Then
								o.Items(i).QtyShipped = Integer.Parse(QtyShippedField.Text)
							End If
						End If
						If QtyReturnedField IsNot Nothing Then
							o.Items(i).QtyReturned = Integer.Parse(QtyReturnedField.Text)
							' Returns are capped at the shipped quantity. Typing 5 returned when 2
							' were shipped stores 2.
							If o.Items(i).QtyReturned > o.Items(i).QtyShipped Then
								o.Items(i).QtyReturned = o.Items(i).QtyShipped
							End If
						End If
						If AdjustedPriceField IsNot Nothing Then
							o.Items(i).AdjustedSitePrice = Decimal.Parse(AdjustedPriceField.Text)
						End If
						' Item IDs are treated as unique, so the search stops at the first match.
						Exit For
					End If
				Next
			End If
		Next
	End Sub

End Class
