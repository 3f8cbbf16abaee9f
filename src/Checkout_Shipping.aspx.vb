' Lets a signed-in shopper choose a shipping method, apply gift certificates and pick or enter a
' payment method, then sends them on to the confirmation page. On every request the page reloads
' the current cart, recalculates gift certificate amounts and runs the checkout pipeline. The
' pipeline's response decides whether the shipping step applies. The offered shipping methods are
' kept in view state as an array, and each list item's value is its index in that array, so a
' postback can map the chosen row back to a method object. Continue validates the shipping choice,
' writes it to the order, then validates the payment and stores a single payment record. The gift
' certificate and coupon actions save their change and redirect back to this page, so a fresh
' first-request load recomputes every total.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class checkout_shipping
    Inherits BaseStorePage

	''' <summary>
	''' Reassigned from the current shopping cart on every Page_Load, which runs before postback
	''' event handlers, so every helper and click handler can rely on it being set.
	''' </summary>
	Private thisOrder As TorriTra.IXNOTRO.Core.Orders.Order
	''' <summary>
	''' Set on every load by running the checkout pipeline on the cart. Both Page_Load and
	''' btnContinue_Click read ShippingMethodRequired from it to decide whether the shipping step
	''' applies.
	''' </summary>
	Private pipeResponse As TorriTra.IXNOTRO.Core.Pipelines.OrderPipelineResponse

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
        ' The flag lives on the base page and is set during Init, so it is in place before any
        ' Load logic on this page runs.
        Me.RequiresSSL = True
	End Sub
#End Region

    ''' <summary>
    ''' Hidden by SetVisiblePaymentControls when no payment method is enabled, which leaves the
    ''' shopper no way to continue.
    ''' </summary>
    Protected WithEvents btnContinue As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Each item's Value is the index of its method in the view-state array, and
    ''' WriteShipMethodToCart relies on SelectedIndex lining up with that array.
    ''' </summary>
    Protected WithEvents ShipMethodsList As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents WelcomeDescription As System.Web.UI.WebControls.Label
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents pnlShipping As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Shows every warning and caught exception on this page; btnContinue_Click clears it before
    ''' validating.
    ''' </summary>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents GiftCertificateField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddCertificate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlGiftCertificate As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Its text is built as HTML with &lt;br&gt; separators, so any data put into it must be
    ''' encoded first.
    ''' </summary>
    Protected WithEvents lblAmountRemaining As System.Web.UI.WebControls.Label
    Protected WithEvents rbCreditCard As System.Web.UI.WebControls.RadioButton
    Protected WithEvents logoVisa As System.Web.UI.WebControls.Image
    Protected WithEvents logoMasterCard As System.Web.UI.WebControls.Image
    Protected WithEvents logoDiscover As System.Web.UI.WebControls.Image
    Protected WithEvents logoAmex As System.Web.UI.WebControls.Image
    Protected WithEvents logoDinersClub As System.Web.UI.WebControls.Image
    Protected WithEvents inCCNameOnCard As System.Web.UI.WebControls.TextBox
    Protected WithEvents valNameOnCard As System.Web.UI.WebControls.RequiredFieldValidator
    ''' <summary>
    ''' Holds either a newly typed number or the mask "****-****-****-****". ValidateCC and
    ''' CheckCreditCardInfo both read the mask as "reuse the saved card number".
    ''' </summary>
    Protected WithEvents inCCCardNumber As System.Web.UI.WebControls.TextBox
    Protected WithEvents inCVV As System.Web.UI.WebControls.TextBox
    Protected WithEvents rbPayPal As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lblPayPalDescription As System.Web.UI.WebControls.Label
    Protected WithEvents rbPurchaseOrder As System.Web.UI.WebControls.RadioButton
    Protected WithEvents PurchaseOrderField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPurchaseOrderDescription As System.Web.UI.WebControls.Label
    Protected WithEvents rbTelephone As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lblTelephoneDescription As System.Web.UI.WebControls.Label
    Protected WithEvents rbEmail As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lblEmailDescription As System.Web.UI.WebControls.Label
    Protected WithEvents rbFax As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lblFaxDescription As System.Web.UI.WebControls.Label
    Protected WithEvents rbCheck As System.Web.UI.WebControls.RadioButton
    Protected WithEvents lblCheckByMail As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These rows are shown or hidden per payment setting by SetVisiblePaymentControls, on the
    ''' first request only.
    ''' </summary>
    Protected WithEvents trCreditCard As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trPayPal As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trPurchaseOrder As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trTelephone As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trEmail As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trFax As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trCheckByMail As System.Web.UI.HtmlControls.HtmlTableRow
    ''' <summary>
    ''' Both expiration lists start with a placeholder whose value is 0, and ValidateCC treats any
    ''' value below 1 as "not chosen".
    ''' </summary>
    Protected WithEvents ExpMonthField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents ExpYearField As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents lstCardType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents pnlUPSCopyright As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Raises CouponChanged, which this page handles by reloading itself.
    ''' </summary>
    Protected WithEvents PromotionalCode1 As PromotionalCode

    ''' <summary>
    ''' Runs on every request. On the first request it sets up static display data; on every request
    ''' it checks sign-in, reloads the cart, recalculates gift certificates, runs the pipeline and
    ''' refreshes the payment area; on the first request it also builds the shipping list.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only needed on the first request, because these control properties carry over in view
        ' state on postbacks.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet
            PageTitle = "Shipping and Payment"
            btnContinue.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetThemedButton("Continue.gif")
            btnAddCertificate.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetThemedButton("go.gif")
            'anti auto-fill code for input fields
            inCCCardNumber.Attributes.Add("AUTOCOMPLETE", "off")
            inCCNameOnCard.Attributes.Add("AUTOCOMPLETE", "off")
            inCVV.Attributes.Add("AUTOCOMPLETE", "off")
            ' The validator shows only an icon tag; VerifyPaymentInfo puts the readable "Name on
            ' card is required." text in msg.
            valNameOnCard.Text = TorriTra.IXNOTRO.Core.ImageHelper.GetErrorIconTag()
        End If

        ' Dit we come here from the checkout_login page?
        ' then we need to pre-populate this page with the registered data
        ' otherwise, we need to go to the login page to get the user information then come back here

        If WebAppSettings.GiftCertificatesAllowed = True Then
            ' Set on every request, not only the first, so a change to the setting also applies on
            ' postbacks.
            pnlGiftCertificate.Visible = True
        Else
            pnlGiftCertificate.Visible = False
        End If
        ' Redirecting with endResponse True ends the request, so an anonymous visitor never
        ' reaches the cart or pipeline code below.
        If Not (TorriTra.IXNOTRO.Core.SOLNOROStore.IsUserAuthenticated) Then Response.Redirect("Checkout_Login.aspx", True)

        ' The page object is new on each request, so the cart must be loaded again before any
        ' handler uses thisOrder.
        thisOrder = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentShoppingCart()

        ' we re-calculate the gift certificate amounts here so that the correct gift certificate
        ' amount is shown on the UI.
        thisOrder.CalculateGiftCertificateAmounts()
        ' Runs after the gift certificate recalculation, so the pipeline sees current certificate
        ' amounts. Its response gates both the shipping panel and the Continue logic.
        pipeResponse = TorriTra.IXNOTRO.Core.Pipelines.CheckoutPipeline.Run(thisOrder)

        ' Called on every request, not only the first, because LoadPaymentControls always
        ' refreshes the amount-remaining label.
        LoadPaymentControls()

        ' The shipping list is built only on the first request. On postbacks the list and its
        ' view-state array carry over, so the shopper's selection survives.
        If Not Page.IsPostBack Then
            If pipeResponse.ShippingMethodRequired Then
                LoadShippingMethods()
                ' The panel is shown only when the pipeline asks for a shipping method, and
                ' provider-specific notices are switched inside this branch.
                pnlShipping.Visible = True
                'Can only do live rates with UPS, so display UPS Copyright
                If TorriTra.IXNOTRO.Core.WebAppSettings.ShippingRealTimeProvider = Shipping.RealTimeProvider.UPS Then
                    pnlUPSCopyright.Visible = True
                Else
                    pnlUPSCopyright.Visible = False
                End If
            Else
                ' With the panel hidden, btnContinue_Click skips shipping validation entirely and
                ' checks only the payment.
                pnlShipping.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ShipMethodsList in one of two ways. It adds one item per available method with its
    ''' discounted price, or, when the service returns Nothing or an empty array, a single
    ''' placeholder item backed by a one-element placeholder array, so the selected index always
    ''' maps to an element.
    ''' </summary>
    Private Sub LoadShippingMethods()
        Try
            ' Acts only on the first request, the same condition its caller already checks.
            If Not Page.IsPostBack Then
                Me.ShipMethodsList.Items.Clear()
                Dim availableMethods() As TorriTra.IXNOTRO.Core.Shipping.AvailableShippingMethod = TorriTra.IXNOTRO.Core.ShippingServices.GetAvailableShippingMethodsForOrder(thisOrder)
                If Not availableMethods Is Nothing Then
                    If availableMethods.Length > 0 Then
                        ' The array is saved before the items are built, and the loop index i is
                        ' the link between each list item and its array element.
                        Me.ViewState("AvailableMethods") = availableMethods
                        Dim itemCost As Decimal
                        Dim discountedCost As Decimal
                        Dim i As Integer
                        For i = 0 To availableMethods.Length - 1
                            itemCost = availableMethods(i).Cost
                            ' The discount only changes the displayed text. The stored array keeps
                            ' the undiscounted Cost, and the discount is not applied to the order
                            ' here.
                            discountedCost = TorriTra.IXNOTRO.Core.DiscountingServices.Discounts.CalculateDiscountsForShipping(itemCost, thisOrder, availableMethods(i).ServiceCode)
                            Dim shipItem As New ListItem
                            ' Stores the array index, not the service code; WriteShipMethodToCart
                            ' reads SelectedIndex rather than this value.
                            shipItem.Value = i
                            ' When there is no discount, only the price is shown, formatted with
                            ' the current culture's currency format ({0:c}).
                            If itemCost = discountedCost Then
                                shipItem.Text = String.Format("{0:c}", availableMethods(i).Cost) & " - " & availableMethods(i).DisplayName
                            Else
                                ' With a discount, for example a cost of 10 discounted to 7.5, the
                                ' text shows the original price struck through in brackets, then
                                ' the reduced price, then the name, all in the culture's currency
                                ' format.
                                shipItem.Text = "<span style=""text-decoration: line-through;"">(" & String.Format("{0:c}", itemCost) & ")</span> " & String.Format("{0:c}", discountedCost) & " - " & availableMethods(i).DisplayName
                            End If
                            Me.ShipMethodsList.Items.Add(shipItem)
                            shipItem = Nothing
                        Next
                    Else

                        'No available methods displays No Methods and 'TBD' as the choice for the Shipping Method=-99
                        'If you dont want this displayed on the Shipping Pages set Them Hidden first Line.
                        Dim shipItem As New ListItem

                        shipItem.Text = WebAppSettings.ShippingNoAvailableMethodsMessage
                        ' This item's value differs from the other branch, but it sits at index 0,
                        ' which matches the one placeholder element stored below.
                        shipItem.Value = 99999
                        Me.ShipMethodsList.Items.Add(shipItem)
                        shipItem = Nothing

                        ' A zero-cost placeholder with the existing "To Be Determined" name, so
                        ' the cart still gets a shipping method when none are offered.
                        Dim oMethod As New Shipping.AvailableShippingMethod
                        oMethod.Cost = 0
                        oMethod.DisplayName = "To Be Determined"
                        oMethod.ServiceCode = -99
                        oMethod.ShippingType = 99999 'TBD

                        ' ReDim replaces the empty array with a one-element array, so that index 0
                        ' exists for the placeholder item.
                        ReDim availableMethods(0)
                        availableMethods(0) = oMethod
                        Me.ViewState("AvailableMethods") = availableMethods
                    End If
                Else
                    'No available methods displays No Methods and 'TBD' as the choice for the Shipping Method=-99
                    'If you dont want this displayed on the Shipping Pages set Them Hidden first Line.
                    Dim shipItem As New ListItem
                    ' The Nothing result is handled exactly like the empty-array case above.
                    shipItem.Text = WebAppSettings.ShippingNoAvailableMethodsMessage
                    shipItem.Value = 99999
                    Me.ShipMethodsList.Items.Add(shipItem)
                    shipItem = Nothing

                    Dim oMethod As New Shipping.AvailableShippingMethod
                    oMethod.Cost = 0
                    oMethod.DisplayName = "To Be Determined"
                    oMethod.ServiceCode = -99
                    oMethod.ShippingType = 99999 'TBD

                    ReDim availableMethods(0)
                    availableMethods(0) = oMethod
                    Me.ViewState("AvailableMethods") = availableMethods
                End If
                ' Selects the first item by default, so VerifyShippingInfo passes unless the list
                ' is empty.
                If Me.ShipMethodsList.Items.Count > 0 AndAlso Me.ShipMethodsList.SelectedItem Is Nothing Then Me.ShipMethodsList.Items(0).Selected = True
            End If
        Catch ex As Exception
            ' Errors are shown on the page rather than thrown, so the list may be left partly
            ' filled.
            Me.msg.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the array from view state, takes the element at the list's SelectedIndex and asks
    ''' ShippingServices to apply it to the order. Returns True only when that call reports success.
    ''' Any exception is logged and gives False, so the caller just stays on the page without a new
    ''' message.
    ''' </summary>
    Public Function WriteShipMethodToCart() As Boolean
        Dim Written As Boolean = False
        Try
            ' Needs both list items and the saved array. The array exists only if
            ' LoadShippingMethods ran on an earlier first request of this page.
            If Me.ShipMethodsList.Items.Count > 0 AndAlso Not (Me.ViewState("AvailableMethods") Is Nothing) Then
                Dim availableMethods() As TorriTra.IXNOTRO.Core.Shipping.AvailableShippingMethod = CType(Me.ViewState("AvailableMethods"), TorriTra.IXNOTRO.Core.Shipping.AvailableShippingMethod())
                If Not availableMethods Is Nothing Then
                    ' Guards against a selected index beyond the array. The caller has already
                    ' confirmed through VerifyShippingInfo that an item is selected.
                    If availableMethods.Length > Me.ShipMethodsList.SelectedIndex Then
                        If TorriTra.IXNOTRO.Core.ShippingServices.ApplyAvailableShippingMethodToOrder(thisOrder, availableMethods(Me.ShipMethodsList.SelectedIndex)) Then Written = True
                    End If
                End If
                availableMethods = Nothing
            End If
        Catch ex As Exception
            TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
        Return Written
    End Function

    ''' <summary>
    ''' Runs after Page_Load has reloaded the order and pipeline response. The shipping choice is
    ''' checked and written first, then the payment. Because of AndAlso, the payment is not
    ''' validated when writing the shipping method fails. The redirect happens only when every step
    ''' succeeds; otherwise any warnings stay in msg.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnContinue.Click
        ' Removes messages from earlier steps so only this attempt's warnings are shown.
        msg.Clear()
        If pipeResponse.ShippingMethodRequired Then
            If VerifyShippingInfo() Then
                If WriteShipMethodToCart() AndAlso VerifyPaymentInfo() Then
                    Response.Redirect("checkout_confirm.aspx")
                End If
            End If
        Else
            ' No shipping step is needed, so the payment alone decides whether to move on.
            If VerifyPaymentInfo() Then
                Response.Redirect("checkout_confirm.aspx")
            End If
        End If
    End Sub

#Region "Payment Controls"

    ''' <summary>
    ''' On the first request it sets the default payment choice, fills the dropdowns and
    ''' descriptions, and then overlays data from earlier payments. The order matters: the lists
    ''' must be filled before PopulateCCControls selects values in them, and SetPaymentMethod must
    ''' run after SetVisiblePaymentControls so a saved method can replace the default.
    ''' </summary>
    Private Sub LoadPaymentControls()
        If Not Page.IsPostBack Then
            SetVisiblePaymentControls()
            'Load the credit card specific options
            Try
                LoadMonths()
                LoadYears()
                LoadCardTypes()
                lblPayPalDescription.Text = WebAppSettings.PaymentDescriptionPayPal
                lblTelephoneDescription.Text = WebAppSettings.PaymentDescriptionTelephone
                lblPurchaseOrderDescription.Text = WebAppSettings.PaymentDescriptionPurchaseOrder
                lblFaxDescription.Text = WebAppSettings.PaymentDescriptionFax
                lblEmailDescription.Text = WebAppSettings.PaymentDescriptionEmail
                lblCheckByMail.Text = WebAppSettings.PaymentDescriptionCheck
                'Review last card entered, if exists, populate controls on form
                PopulateCCControls()
                'Set the payment radio button to the last payment type or charge to credit card by default
                SetPaymentMethod()
            Catch ex As Exception
                ' This also catches the ArgumentException that LoadCardTypes throws, so later
                ' steps in the block are skipped but the page still renders.
                Me.msg.ShowException(ex)
            End Try
        End If
        ' Runs on every request, so the totals reflect any certificate added before a reload.
        LoadAmountRemaining()
    End Sub

    ''' <summary>
    ''' Recalculates certificate amounts, then builds the label as HTML. It shows the grand total,
    ''' one line per received gift certificate payment with its amount, and, only if there was at
    ''' least one, the remaining total as returned by GetRequestedRemainingTotal.
    ''' </summary>
    Private Sub LoadAmountRemaining()
        ' we need to call the calculation method here so that it will show the new
        ' grand total after the updated gift certificate uses.
        thisOrder.CalculateGiftCertificateAmounts()

        Me.lblAmountRemaining.Text = "Total Before Certificates: " & String.Format("{0:c}", thisOrder.GrandTotal) & "<br>"
        Dim GCPresent As Boolean = False
        Dim i As Integer
        For i = 0 To thisOrder.Payments.Length - 1
            If thisOrder.Payments(i).PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received AndAlso thisOrder.Payments(i).PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate Then
                ' The certificate number comes from stored data and goes into HTML text, so it is
                ' encoded here.
                Me.lblAmountRemaining.Text &= "Gift Certificate " & Web.HttpUtility.HtmlEncode(thisOrder.Payments(i).GiftCertificateNumber) & " " & String.Format("{0:C}", thisOrder.Payments(i).Amount) & "<br>"
                GCPresent = True
            End If
        Next
        If GCPresent Then
            Me.lblAmountRemaining.Text &= "Amount Remaining after Gift Certificate(s): " & String.Format("{0:C}", thisOrder.GetRequestedRemainingTotal())
        End If
    End Sub

    ''' <summary>
    ''' Checks each payment setting in a fixed order: credit card, PayPal, purchase order,
    ''' telephone, email, fax, check. Each enabled row is shown, and the Selected flag checks only
    ''' the first enabled one. For example, with cards disabled and purchase order and telephone
    ''' enabled, both rows appear and purchase order is checked.
    ''' </summary>
    Public Sub SetVisiblePaymentControls()
        Dim Selected As Boolean = False
        If WebAppSettings.PaymentEnabledCreditCard Then
            trCreditCard.Visible = True
            If Not Selected Then
                Selected = True
                rbCreditCard.Checked = True
            End If
        Else
            trCreditCard.Visible = False
        End If
        If WebAppSettings.PaymentEnabledPayPal Then
            trPayPal.Visible = True
            If Not Selected Then
                Selected = True
                rbPayPal.Checked = True
            End If
        Else
            trPayPal.Visible = False
        End If
        If WebAppSettings.PaymentEnabledPurchaseOrder Then
            trPurchaseOrder.Visible = True
            If Not Selected Then
                Selected = True
                rbPurchaseOrder.Checked = True
            End If
        Else
            trPurchaseOrder.Visible = False
        End If
        If WebAppSettings.PaymentEnabledTelephone Then
            trTelephone.Visible = True
            If Not Selected Then
                Selected = True
                rbTelephone.Checked = True
            End If
        Else
            trTelephone.Visible = False
        End If
        If WebAppSettings.PaymentEnabledEmail Then
            trEmail.Visible = True
            If Not Selected Then
                Selected = True
                rbEmail.Checked = True
            End If
        Else
            trEmail.Visible = False
        End If
        If WebAppSettings.PaymentEnabledFax Then
            trFax.Visible = True
            If Not Selected Then
                Selected = True
                rbFax.Checked = True
            End If
        Else
            trFax.Visible = False
        End If
        If WebAppSettings.PaymentEnabledCheck Then
            trCheckByMail.Visible = True
            If Not Selected Then
                Selected = True
                rbCheck.Checked = True
            End If
        Else
            trCheckByMail.Visible = False
        End If
        ' No setting was enabled, so there is nothing to pay with; the warning is shown and
        ' Continue is removed.
        If Not Selected Then
            msg.ShowWarning("No payment methods are available. Please contact the site administrator to place your order.")
            btnContinue.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the year list with a "----" placeholder (value 0), then ten years starting at the
    ''' server's current local year. If that year is Y, the items run from Y to Y+9, with Text and
    ''' Value both holding the year number.
    ''' </summary>
    Public Sub LoadYears()
        Me.ExpYearField.Items.Clear()
        Me.ExpYearField.Items.Add(New ListItem("----", 0))
        Dim cardyear As Integer
        Dim cardyearstart As Integer
        Dim yearItem As ListItem
        Dim dtLocal As DateTime

        ' Uses the server's local clock, so the first year offered follows the server's time zone.
        dtLocal = DateTime.UtcNow.ToLocalTime
        cardyearstart = dtLocal.Year
        cardyear = 0

        For cardyear = 0 To 9
            yearItem = New ListItem
            yearItem.Text = cardyear + cardyearstart
            yearItem.Value = cardyear + cardyearstart
            Me.ExpYearField.Items.Add(yearItem)
            yearItem = Nothing
        Next
        cardyear = Nothing
        cardyearstart = Nothing
    End Sub

    ''' <summary>
    ''' Fills the month list with a "--" placeholder (value 0), then months 1 to 12 as unpadded
    ''' numbers, which PopulateCCControls matches against stored month values.
    ''' </summary>
    Public Sub LoadMonths()
        Me.ExpMonthField.Items.Clear()
        Me.ExpMonthField.Items.Add(New ListItem("--", 0))
        Dim cardmonth As Integer = 0
        For cardmonth = 1 To 12
            Dim monthItem As New ListItem
            monthItem.Text = cardmonth.ToString
            monthItem.Value = cardmonth
            Me.ExpMonthField.Items.Add(monthItem)
            monthItem = Nothing
        Next
        cardmonth = Nothing
    End Sub

    ''' <summary>
    ''' Hides every logo, then adds one list item per active card row from the PaymentCards table
    ''' and shows the logo that matches that row's code. The list is appended to without clearing,
    ''' which works because it is called only on the first request.
    ''' </summary>
    Public Sub LoadCardTypes()
        logoAmex.Visible = False
        logoDinersClub.Visible = False
        logoDiscover.Visible = False
        logoMasterCard.Visible = False
        logoVisa.Visible = False

        Try
            Dim cc As New TorriTra.IXNOTRO.Core.Payment.PaymentCards
            Dim activeCC As DataTable = cc.ActiveToDataTable

            If activeCC.Rows.Count > 0 Then
                Dim c As Integer = 0
                For c = 0 To activeCC.Rows.Count - 1
                    Dim ccTypesItem As New ListItem

                    ccTypesItem.Text = CType(activeCC.Rows(c).Item("name"), String)
                    ' The code column is parsed as an Integer, so a non-numeric code throws and
                    ' ends up as the ArgumentException below.
                    ccTypesItem.Value = Integer.Parse(CType(activeCC.Rows(c).Item("code"), String))
                    Me.lstCardType.Items.Add(ccTypesItem)
                    ccTypesItem = Nothing

                    Select Case CType(activeCC.Rows(c).Item("code"), Integer)
                        Case 4 ' Amex
                            logoAmex.Visible = True
                        Case 5 ' Diner
                            logoDinersClub.Visible = True
                        Case 3 ' Discover
                            logoDiscover.Visible = True
                        Case 2 ' MC
                            logoMasterCard.Visible = True
                        Case 1 ' visa
                            logoVisa.Visible = True
                        Case Else
                    End Select
                Next
            End If
            ' Inserted after the loop at index 0 so it is the first and default item. ValidateCC
            ' reads its value 0 as "no card type selected".
            Me.lstCardType.Items.Insert(0, New ListItem("< Select A Card Type >", 0))

            cc = Nothing
        Catch ex As Exception
            ' The original exception type is replaced and only its message is kept.
            ' LoadPaymentControls catches the result.
            Throw New ArgumentException("Couldn't Load Card Types: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every payment on the order. For a received credit card payment it restores the expiry
    ''' month, year and card type only when they hold non-zero values, copies the holder name, and
    ''' shows the mask instead of a stored number longer than 14 characters. For a purchase order
    ''' payment it restores the PO number. When several payments match, the last one wins.
    ''' </summary>
    Public Sub PopulateCCControls()
        Dim Payment As TorriTra.IXNOTRO.Core.Orders.OrderPayment
        Dim i As Integer = 0
        For i = 0 To thisOrder.Payments.Length - 1
            Payment = thisOrder.Payments(i)
            If Payment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received Then
                Select Case Payment.PaymentMethod
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
                        If Payment.CreditCardExpMonth > 0 Then Me.ExpMonthField.SelectByValue(Payment.CreditCardExpMonth)
                        If Payment.CreditCardExpYear > 0 Then Me.ExpYearField.SelectByValue(Payment.CreditCardExpYear)
                        If Payment.CreditCardType <> 0 Then Me.lstCardType.SelectByValue(Payment.CreditCardType)
                        Me.inCCNameOnCard.Text = Payment.CreditCardHolder
                        ' This mask must match exactly the string compared in ValidateCC and
                        ' CheckCreditCardInfo; if one changes, all three must change.
                        If Payment.CreditCardNumber.Length > 14 Then Me.inCCCardNumber.Text = "****-****-****-****"
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder
                        PurchaseOrderField.Text = Payment.PurchaseOrderNumber
                End Select
            End If
            Payment = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Replaces the default radio choice with the method of the order's received payments, but only
    ''' when that method is still enabled, and the last matching payment wins. CustomerAccount,
    ''' GiftCertificate and Data payments leave the current choice as it is.
    ''' </summary>
    Public Sub SetPaymentMethod()
        Dim Payment As TorriTra.IXNOTRO.Core.Orders.OrderPayment
        Dim i As Integer = 0
        For i = 0 To thisOrder.Payments.Length - 1
            Payment = thisOrder.Payments(i)
            If Payment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received Then
                Select Case Payment.PaymentMethod
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CustomerAccount
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Check
                        If WebAppSettings.PaymentEnabledCheck Then rbCheck.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
                        If WebAppSettings.PaymentEnabledCreditCard Then rbCreditCard.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate
                        ' do nothing for Gift Certificates because only one set of controls is 
                        ' kept for them.
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Data
                        ' do nothing because data payment is handled by other pages. 
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PayPal
                        If WebAppSettings.PaymentEnabledPayPal Then rbPayPal.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Telephone
                        If WebAppSettings.PaymentEnabledTelephone Then rbTelephone.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Email
                        If WebAppSettings.PaymentEnabledEmail Then rbEmail.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Fax
                        If WebAppSettings.PaymentEnabledFax Then rbFax.Checked = True
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder
                        If WebAppSettings.PaymentEnabledPurchaseOrder Then rbPurchaseOrder.Checked = True
                End Select
            End If
            Payment = Nothing
        Next
    End Sub
#End Region

#Region "Local Functions"
    ''' <summary>
    ''' Collects every problem into one text block: card type missing, card number failing the
    ''' type-specific check, expiry month or year not chosen. It shows them together in a single
    ''' warning and returns False if any problem was found.
    ''' </summary>
    Private Function ValidateCC() As Boolean
        Dim IsCCValid As Boolean = True
        Dim CCErrorText As String = ""
        Dim cardCheck As New TorriTra.Utilities.CreditCardValidator

        'Card Number Validations
        'Fill text box with previous card entry (known only by us)
        Dim CardNum As String = ""
        Dim i As Integer
        ' The mask means the shopper kept the saved card, so the number is taken from the last
        ' received credit card payment. If there is none, CardNum stays empty and the validator
        ' judges that.
        If Me.inCCCardNumber.Text = "****-****-****-****" Then
            Dim payment As TorriTra.IXNOTRO.Core.Orders.OrderPayment
            For i = 0 To thisOrder.Payments.Length - 1
                payment = thisOrder.Payments(i)
                If payment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received AndAlso payment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard Then
                    CardNum = payment.CreditCardNumber 'Last saved card number
                End If
                payment = Nothing
            Next
        Else
            ' The cleaned number is written back into the box, so CheckCreditCardInfo later stores
            ' the cleaned form.
            inCCCardNumber.Text = cardCheck.CleanCardNumber(inCCCardNumber.Text)
            CardNum = inCCCardNumber.Text 'New card number entered
        End If
        ' A value of 0 comes only from the "< Select A Card Type >" placeholder.
        If CType(Me.lstCardType.SelectedValue, Double) = 0 Then
            CCErrorText &= "Please select a card type"
            IsCCValid = False
        Else
            'Card type is verified
            Dim CardCheckOK As Boolean = False

            ' Each card type code is mapped to a one-letter type for the validator. A code not
            ' listed here leaves CardCheckOK False, so the validator's current ErrorMessage is
            ' reported.
            Select Case CType(Me.lstCardType.SelectedValue, Integer)
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.American_Express
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "A")
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub_CarteBlanche
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "C")
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover_Card
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "D")
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "J")
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.MasterCard
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "M")
                Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa
                    CardCheckOK = cardCheck.ValidateCard(CardNum, "V")
            End Select

            If CardCheckOK Then
                IsCCValid = True
            Else
                ' The leading <br> keeps this message on its own line within the combined warning.
                CCErrorText = CCErrorText & "<br>" & cardCheck.ErrorMessage
                IsCCValid = False
            End If
        End If

        'Exp Month Validation
        If CType(Me.ExpMonthField.SelectedItem.Value, Double) < 1 Then
            ' The placeholder's value 0 fails the below-1 test.
            CCErrorText &= "<br>Please select an expiration month"
            IsCCValid = False
        End If

        'Exp Year Validation
        If CType(Me.ExpYearField.SelectedItem.Value, Double) < 1 Then
            CCErrorText &= "<br>Please select an expiration year"
            IsCCValid = False
        End If

        'finished validations

        cardCheck = Nothing

        'Final ones
        If CCErrorText.Trim.Length > 0 Then
            ' Any collected text forces a False result, even one that was set to True after the
            ' card check, and shows every problem together.
            Me.msg.ShowWarning(CCErrorText)
            IsCCValid = False
        End If

        Return IsCCValid
    End Function

    ''' <summary>
    ''' Returns False with no message when the list is empty, False with a warning when nothing is
    ''' selected, and True otherwise.
    ''' </summary>
    Private Function VerifyShippingInfo() As Boolean
        Dim verified As Boolean = False
        If Me.ShipMethodsList.Items.Count > 0 Then
            If Me.ShipMethodsList.SelectedItem Is Nothing Then
                msg.ShowWarning("Please select a shipping method")
            Else
                verified = True
            End If
        End If

        Return verified
    End Function

    ''' <summary>
    ''' Recalculates certificates first so the payment amount reflects them. Typing a card number
    ''' forces the credit card path. The card path checks expiry, name, CVV and then the card
    ''' details, and saves the payment; any other choice is saved directly. The first failing check
    ''' shows its warning and gives False.
    ''' </summary>
    Private Function VerifyPaymentInfo() As Boolean
        Dim verified As Boolean = True

        ' NOTE: We need to re-calculate the gift certificate amounts before continuing here
        ' because the other 3 page redirects on this page bypass the automatic re-calculation 
        ' on page load.
        thisOrder.CalculateGiftCertificateAmounts()

        If WebAppSettings.PaymentEnabledCreditCard Then
            ' Any text in the number box switches to card payment even if another option was
            ' checked, and the restored mask counts as text too.
            If inCCCardNumber.Text.Trim.Length > 0 Then rbCreditCard.Checked = True
        End If
        If rbCreditCard.Checked Then

            'Make sure the credit card has not expired
            Dim exp As Boolean = False
            'Validating the ccExpYear and cc
            If Me.ExpYearField.SelectedValue = System.DateTime.Now.Year Then						'This year
                ' Only a card expiring in the current year with a month earlier than the current
                ' one is rejected here. For example, if the current month is 6, month 5 is
                ' rejected and month 6 is accepted. The year placeholder 0 is never the current
                ' year, so it passes this check and is caught later by ValidateCC.
                If Me.ExpMonthField.SelectedValue < System.DateTime.Now.Month Then				'Expires this month or before
                    exp = False																		'Do not accept
                Else
                    exp = True
                End If
            Else
                exp = True
            End If

            If exp Then
                ' The required-name validator is run by hand, only on the card path, so the name
                ' is required only for card payments.
                valNameOnCard.Validate()
                If valNameOnCard.IsValid Then
                    ' The CVV is checked before the card details, so CheckCreditCardInfo, which
                    ' saves the payment, runs only after CVV and name have passed.
                    If CheckCVVCode() Then
                        If Not CheckCreditCardInfo() Then verified = False
                    Else
                        Me.msg.ShowWarning("Security Code is required, or is not in correct format.  Please enter the 3 or 4 digit security code on your credit card.")
                        verified = False
                    End If
                Else
                    Me.msg.ShowWarning("Name on card is required.")
                    verified = False
                End If
            Else
                Me.msg.ShowWarning("The card expiration date you have selected is invalid. Please select an expiration date after today.")
                verified = False
            End If
        Else
            'Saves non cc payment to order
            If Not Me.SaveNonCCPaymentMethod Then verified = False
        End If

        Return verified
    End Function

    ''' <summary>
    ''' Passes whenever RequireCvv is off. Otherwise the trimmed input must be 3 or 4 characters
    ''' long and pass IsNumeric.
    ''' </summary>
    Private Function CheckCVVCode() As Boolean
        Dim Verified As Boolean = False

        'verify cvv
        If WebAppSettings.RequireCvv = False Then
            Verified = True
        Else
            If inCVV.Text.Trim.Length >= 3 And inCVV.Text.Trim.Length <= 4 _
                AndAlso IsNumeric(inCVV.Text.Trim) Then
                Verified = True
            End If
        End If

        Return Verified
    End Function

    ''' <summary>
    ''' Runs ValidateCC and, if it passes, builds a received credit card payment for
    ''' GetRequestedRemainingTotal, which is the total left after certificates, just recalculated by
    ''' VerifyPaymentInfo. It then hands the payment to OrderServices to set as the order's single
    ''' payment method.
    ''' </summary>
    Private Function CheckCreditCardInfo() As Boolean
        Dim Verified As Boolean = False
        If ValidateCC() Then
            Dim empty As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
            empty.OrderID = thisOrder.ID
            empty.Amount = thisOrder.GetRequestedRemainingTotal()
            empty.AuditDate = DateTime.Now

            empty.CreditCardExpMonth = CType(Me.ExpMonthField.SelectedValue, Integer)
            empty.CreditCardExpYear = CType(Me.ExpYearField.SelectedValue, Integer)
            ' The holder name is stored HTML-encoded, and PopulateCCControls later copies this
            ' stored form back into the name box.
            empty.CreditCardHolder = Web.HttpUtility.HtmlEncode(Me.inCCNameOnCard.Text.Trim)
            ' Same mask rule as ValidateCC: reuse the number from the last received credit card
            ' payment on the order.
            If Me.inCCCardNumber.Text = "****-****-****-****" Then
                Dim payment As TorriTra.IXNOTRO.Core.Orders.OrderPayment
                Dim i As Integer
                For i = 0 To thisOrder.Payments.Length - 1
                    payment = thisOrder.Payments(i)
                    If payment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received AndAlso payment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard Then
                        empty.CreditCardNumber = payment.CreditCardNumber
                    End If
                    payment = Nothing
                Next
            Else
                empty.CreditCardNumber = Me.inCCCardNumber.Text.Trim
            End If
            empty.CreditCardType = CType(Me.lstCardType.SelectedValue, Integer)
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
            empty.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received
            ' The CVV is kept in session state rather than on the payment record.
            Me.Session("CVV") = Me.inCVV.Text.Trim
            TorriTra.IXNOTRO.Core.OrderServices.SetSinglePaymentMethodForOrder(empty, thisOrder)
            Verified = True
        End If

        Return Verified

    End Function

    ''' <summary>
    ''' Builds a received payment for the remaining total. Its method comes from the first checked
    ''' option in this order: PayPal, purchase order, telephone, email, fax, check. If none is
    ''' checked, the method keeps the new OrderPayment's default. Returns True whenever the save
    ''' call completes.
    ''' </summary>
    Private Function SaveNonCCPaymentMethod() As Boolean
        Dim Saved As Boolean = False
        Dim empty As New TorriTra.IXNOTRO.Core.Orders.OrderPayment

        empty.OrderID = thisOrder.ID
        empty.Amount = thisOrder.GetRequestedRemainingTotal()
        empty.AuditDate = DateTime.Now
        empty.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received
        If rbPayPal.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.PayPal
        ElseIf rbPurchaseOrder.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder
            ' The PO number is stored HTML-encoded, and PopulateCCControls copies it back as
            ' stored.
            empty.PurchaseOrderNumber = Web.HttpUtility.HtmlEncode(Me.PurchaseOrderField.Text.Trim)
        ElseIf rbTelephone.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.Telephone
        ElseIf rbEmail.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.Email
        ElseIf rbFax.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.Fax
        ElseIf rbCheck.Checked Then
            empty.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.Check
        End If
        TorriTra.IXNOTRO.Core.OrderServices.SetSinglePaymentMethodForOrder(empty, thisOrder)
        Saved = True
        Return Saved
    End Function
#End Region

#Region "Gift Certificate"
    ''' <summary>
    ''' Lowercases and trims the entered number, looks up the certificate and requires its ID to
    ''' equal that text exactly. It rejects a certificate already on the order or one with no
    ''' balance left. Otherwise it records a payment for the smaller of the balance and the
    ''' uncovered total, then reloads the page.
    ''' </summary>
    Private Sub btnAddCertificate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddCertificate.Click
        GiftCertificateField.Text = GiftCertificateField.Text.ToLower
        If GiftCertificateField.Text.Trim.Length < 1 Then
            msg.ShowWarning("Please enter your gift certificate number to add a new gift certificate to this order.")
        Else
            Dim cert As TorriTra.IXNOTRO.Core.Payment.GiftCertificate = TorriTra.IXNOTRO.Core.PaymentServices.GiftCertificates.GetCertificate(GiftCertificateField.Text.Trim)
            If Not cert Is Nothing Then
                ' A lookup result whose ID is not exactly the entered text is treated the same as
                ' not found.
                If cert.CertificateID = GiftCertificateField.Text.Trim Then
                    Dim AlreadyPresent As Boolean = False
                    Dim AmountPayingWithCertificate As Decimal = 0
                    Dim AmountRemainingToCover As Decimal = 0
                    Dim i As Integer
                    For i = 0 To thisOrder.Payments.Length - 1
                        If thisOrder.Payments(i).PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received AndAlso thisOrder.Payments(i).PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate Then
                            ' Sums all certificate payments already on the order, so the new
                            ' certificate covers only what they leave.
                            AmountPayingWithCertificate += thisOrder.Payments(i).Amount
                            If thisOrder.Payments(i).GiftCertificateNumber = cert.CertificateID Then
                                AlreadyPresent = True
                            End If
                        End If
                    Next
                    ' For example, a grand total of 80 with 30 already covered leaves 50. A
                    ' certificate holding 20 then pays 20, and one holding 70 pays 50.
                    AmountRemainingToCover = thisOrder.GrandTotal - AmountPayingWithCertificate
                    If AlreadyPresent Then
                        msg.ShowWarning("That gift certificate is already added to this order.")
                    ElseIf cert.AmountRemaining <= 0 Then
                        msg.ShowWarning("That gift certificate has already been used and has no funds remaining.")
                    Else
                        Dim payment As New TorriTra.IXNOTRO.Core.Orders.OrderPayment
                        payment.AuditDate = DateTime.Now
                        payment.GiftCertificateNumber = cert.CertificateID
                        payment.OrderID = thisOrder.ID
                        payment.PaymentMethod = TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate
                        payment.PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Received
                        If cert.AmountRemaining >= AmountRemainingToCover Then
                            payment.Amount = AmountRemainingToCover
                        Else
                            payment.Amount = cert.AmountRemaining
                        End If
                        TorriTra.IXNOTRO.Core.OrderServices.OrderPayments.CreateNew(payment)
                        ' Redirecting to the page itself gives a fresh first-request load, so the
                        ' amount label, pipeline and lists are rebuilt with the new payment.
                        Response.Redirect("checkout_shipping.aspx")
                    End If
                Else
                    msg.ShowWarning("That gift certificate wasn't found. Please check your certificate number.")
                End If
            Else
                msg.ShowWarning("That gift certificate wasn't found. Please check your certificate number.")
            End If
        End If
    End Sub
#End Region

    Private Sub PromotionalCode1_CouponChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PromotionalCode1.CouponChanged
        ' Reloads as a first request so shipping discounts and totals are recalculated with the
        ' changed coupon.
        Response.Redirect("checkout_shipping.aspx")
    End Sub

End Class
