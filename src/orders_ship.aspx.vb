' Admin page for recording shipments against one order. It loads the order named in the query
' string, shows its payment totals and status icons, and shows one row per package where the
' operator sets carrier, tracking number and shipped quantities per item. Control runs from
' Page_Load to LoadOrder, which fills the header, calls the payment and status renderers and binds
' the package DataList; each package row then binds its own item grid through
' PackageItems_ItemDataBound. The order ID and a checked return URL live in view state so they
' survive postbacks, while the loaded order sits in a per-request field that LoadOrder must set
' before any renderer runs. Submitting walks the same rows back, saves packages and items,
' re-evaluates the order's status and reloads the page.
Imports System.Text
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports System.Web.UI.WebControls
Imports Core = TorriTra.IXNOTRO.Core


Public Class orders_ship
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblPaymentStatus As System.Web.UI.WebControls.Label
    Protected WithEvents btnContinue As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents PackageList As System.Web.UI.WebControls.DataList
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents StatusField As System.Web.UI.WebControls.Label
    Protected WithEvents lnkPackingSlip As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkInvoice As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblOrderNumber As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsername As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblStatus As System.Web.UI.WebControls.Label
    Protected WithEvents TrackByField As TorriTra.WebControls.SelectDropDownList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Set by LoadOrder and read by the payment, status and package-binding methods. The page
    ''' object is rebuilt on each request, so this is Nothing on a postback until LoadOrder runs
    ''' again; btnSubmit_Click calls LoadOrder last, which sets it before the package list is
    ''' rebound.
    ''' </summary>
    Dim thisOrder As Order

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Kept in view state so the ID read from the query string on the first request is still known
    ''' on postbacks. Returns 0 when never set, and LoadOrder treats 0 or less as no order.
    ''' </summary>
    Public Property OrderID() As Integer
        Get
            If ViewState("OrderID") Is Nothing Then Return 0
            Return CInt(ViewState("OrderID"))
        End Get
        Set(ByVal Value As Integer)
            ViewState("OrderID") = Value
        End Set
    End Property

    ''' <summary>
    ''' Return target for the Continue button, kept in view state and empty when no ReturnURL was
    ''' accepted. Page_Load only stores values that passed IsLocalUrl.
    ''' </summary>
    Public Property RedirectURL() As String
        Get
            If ViewState("RedirectURL") Is Nothing Then Return String.Empty
            Return CStr(ViewState("RedirectURL"))
        End Get
        Set(ByVal value As String)
            ViewState("RedirectURL") = value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permissions are checked on every request, postbacks included, before any order data
        ' is read.
        Core.SOLNOROStore.CheckThisPage(Core.Security.RolePermission.AdminLogon)
        Core.SOLNOROStore.CheckThisPage(Core.Security.RolePermission.ESD_EditProductOrder)
        'put user code to initialize the page here
        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = Core.WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = Core.WebAppSettings.MetaDescription
            ' The id is only read on the first request; later postbacks take it from view state
            ' through OrderID.
            If Request.Params("id") <> Nothing Then OrderID = CInt(Request.Params("id"))
            ' RedirectURL stays empty for absolute or protocol-relative links because they fail
            ' IsLocalUrl.
            If Request.Params("ReturnURL") <> Nothing AndAlso IsLocalUrl(Request.Params("ReturnURL")) Then RedirectURL = Request.Params("ReturnURL")
            LoadOrder()
        End If

    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        If url Is Nothing Then Return False
        Dim i As Integer
        For i = 0 To url.Length - 1
            ' Checked on the untrimmed string, so a tab or newline anywhere, even at an end Trim
            ' would remove, rejects the URL.
            If AscW(url.Chars(i)) < 32 Then Return False
        Next
        Dim value As String = url.Trim()
        If value.Length = 0 Then Return False
        ' These prefixes can name another host, so "//host/page" is rejected even though it has no
        ' colon.
        If value.StartsWith("//") OrElse value.StartsWith("/\") OrElse value.StartsWith("\") Then Return False
        Dim colon As Integer = value.IndexOf(":")
        If colon >= 0 Then
            ' A colon with no "/", "?" or "#" anywhere gives separator -1 and is rejected, e.g.
            ' "javascript:x".
            Dim separator As Integer = value.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
            If separator < 0 OrElse colon < separator Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills the order number, instructions, customer mail link, print links, payment table, status
    ''' icons and package list for OrderID. Any exception during that rendering is shown in the
    ''' message control instead of ending the request.
    ''' </summary>
    Private Sub LoadOrder()
        thisOrder = OrderServices.GetExistingOrder(OrderID)
        ' IDs of 0 or less skip all rendering and show only an error message.
        If OrderID > 0 Then
            Try
                lblOrderNumber.Text = thisOrder.CompletedOrderID
                ' Instructions are HTML-encoded because the label writes its Text straight into
                ' the page as markup.
                lblInstructions.Text = Server.HtmlEncode(thisOrder.Instructions)

                Dim sSubject As String = Core.WebAppSettings.SiteName
                sSubject = sSubject & " Order " & thisOrder.CompletedOrderID
                ' Builds a mailto link whose subject is the site name plus " Order " and the
                ' completed order number, and whose body starts with the billing first name and a
                ' comma. Each inserted value is HTML-encoded before it goes into the markup.
                lblUsername.Text = "<a class=""BVSmallText"" href=""mailto:" & Server.HtmlEncode(thisOrder.UserName) & "?subject=" & Server.HtmlEncode(sSubject) & "&body=" & Server.HtmlEncode(thisOrder.BillingAddress.FirstName) & ",""" & ">" & Server.HtmlEncode(thisOrder.UserName) & "</a>"

                ' Start and end are both the completed order number, so the packing slip and
                ' invoice pages get a range of exactly this one order.
                lnkPackingSlip.NavigateUrl = "orders_packingslip.aspx?start=" & thisOrder.CompletedOrderID & "&end=" & thisOrder.CompletedOrderID
                lnkInvoice.NavigateUrl = "orders_printinvoice.aspx?start=" & thisOrder.CompletedOrderID & "&end=" & thisOrder.CompletedOrderID

                ' Both renderers read thisOrder, which was assigned at the top of this method.
                LoadPaymentInformation()
                LoadOrderStatusImages()

                ' With no packages the list keeps the visibility set in its markup. Each bound
                ' package triggers PackageList_ItemDataBound.
                If thisOrder.Packages.Length > 0 Then
                    Me.PackageList.Visible = True
                    Me.PackageList.DataSource = thisOrder.Packages
                    Me.PackageList.DataBind()
                End If

            Catch ex As Exception
                ' Failures from any step above land here, so the page still renders with whatever
                ' was filled before the error.
                msg.ShowException(ex)
            End Try

            ' A confirmation is shown when the query string carries OK=1, after the order itself
            ' has been rendered.
            If CDbl(Request.Params("OK")) = 1 Then
                msg.ShowOK("Package Shipped!")
            End If

        Else
            'don't load page
            msg.ShowError("No Order ID to Load!")
        End If

    End Sub


#Region "Payments"


    ''' <summary>
    ''' Writes an HTML table into lblPaymentStatus. An optional first row describes the payment
    ''' found by FindPaymentMethodIndex; it is followed by Total, Received, Refunded and Remaining
    ''' rows formatted as currency for the current culture.
    ''' </summary>
    Private Sub LoadPaymentInformation()

        Dim sb As New StringBuilder
        Dim idxPurchaseOrder As Integer

        Dim dTotal As Decimal
        Dim dAuthorized As Decimal
        Dim dReceived As Decimal
        Dim dRefunded As Decimal
        Dim dRemaining As Decimal

        'get totals
        dTotal = thisOrder.GrandTotal
        dAuthorized = thisOrder.PaymentTotalAuthorized
        dReceived = thisOrder.PaymentTotalRecieved
        dRefunded = thisOrder.PaymentTotalRefunded
        ' Refunds are added back to what is still owed. For example, total 100, received 80 and
        ' refunded 10 gives (100 - 80) + 10 = 30.
        dRemaining = (dTotal - dReceived) + dRefunded

        sb.Append("<table border=""0"" cellspacing=""0"" cellpadding=""1"" width=""100%"">")

        ' A negative index shows no payment row, and the index is also checked against the
        ' Payments length before it is used.
        idxPurchaseOrder = OrderServices.FindPaymentMethodIndex(thisOrder)
        If (idxPurchaseOrder >= 0) Then
            If thisOrder.Payments.Length > idxPurchaseOrder Then
                sb.Append("<tr><td class=""BVSmallText"" colspan=""2"">")
                Select Case thisOrder.Payments(idxPurchaseOrder).PaymentMethod
                    Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
                        Select Case thisOrder.Payments(idxPurchaseOrder).CreditCardType
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.AmericanExpress
                                sb.Append("Amex ")
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub
                                sb.Append("Diner's Club ")
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover
                                sb.Append("Discover ")
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB
                                sb.Append("JCB ")
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.MasterCard
                                sb.Append("Mastercard ")
                            Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa
                                sb.Append("Visa ")
                        End Select
                        ' Only card numbers longer than 14 characters show their last four digits;
                        ' a 16-digit number yields "-" plus its final four characters. Shorter
                        ' numbers show just the card type name, and card types not listed above
                        ' add no name at all.
                        If thisOrder.Payments(idxPurchaseOrder).CreditCardNumber.Length > 14 Then
                            sb.Append("-" & thisOrder.Payments(idxPurchaseOrder).CreditCardNumber.Substring(thisOrder.Payments(idxPurchaseOrder).CreditCardNumber.Length - 4, 4) & " ")
                        End If
                        sb.Append("</td></tr><tr><td class=""BVSmallText"" align=""left"">")
                        sb.Append("Authorized for: ")
                        sb.Append("</td><td class=""BVSmallText"" align=""right"">")
                        sb.Append(String.Format("{0:c}", dAuthorized))
                    ' Non-card payments show their translated method name and no authorized
                    ' amount.
                    Case Else
                        sb.Append("Pay By: ")
                        sb.Append(OrderServices.TranslatePaymentMethodCodeToString(thisOrder.Payments(idxPurchaseOrder).PaymentMethod))
                End Select
                sb.Append("</td></tr>")
            End If
        End If
        ' These four rows are written whether or not a payment row appeared above.
        sb.Append("<tr><td class=""BVSmallText"" align=""left"">Total:</td><td class=""BVSmallText"" align=""right"">")
        sb.Append(String.Format("{0:c}", dTotal))
        sb.Append("</td></tr>")
        sb.Append("<tr><td class=""BVSmallText"" align=""left"">Received:</td><td class=""BVSmallText"" align=""right"">")
        sb.Append(String.Format("{0:c}", dReceived))
        sb.Append("</td></tr>")
        sb.Append("<tr><td class=""BVSmallText"" align=""left"">Refunded:</td><td class=""BVSmallText"" align=""right"">")
        sb.Append(String.Format("{0:c}", dRefunded))
        sb.Append("</td></tr>")
        sb.Append("<tr><td colspan=""2""><hr></td></tr>")
        sb.Append("<tr><td class=""BVSmallText"" align=""left"">Remaining:</td><td class=""BVSmallText"" align=""right"">")
        sb.Append(String.Format("{0:c}", dRemaining))
        sb.Append("</td></tr>")
        sb.Append("</table>")
        ' Replaces the label's text, so calling LoadOrder again redraws the table rather than
        ' appending to it.
        lblPaymentStatus.Text = sb.ToString

    End Sub

#End Region

    ''' <summary>
    ''' Builds up to three icons into StatusField: order status, then payment status, then shipping
    ''' status. A value not listed in one of the Selects adds no icon for that group.
    ''' </summary>
    Private Sub LoadOrderStatusImages()
        Dim sbStatus As New StringBuilder

        'status
        Select Case thisOrder.StatusCode
            ' Cancelled and voided orders use the same image and differ only in alt text.
            Case Core.Orders.OrderStatusCode.OrderCancelled
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Cancelled"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderComplete
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderComplete.gif"" border=""0"" alt=""Complete"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderInProcess
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderInProcess.gif"" border=""0"" alt=""In Process"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderOnHold
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderOnHold.gif"" border=""0"" alt=""On Hold"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderProblem
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderProblem.gif"" border=""0"" alt=""Problem Order"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderShoppingCart
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/Cart.gif"" border=""0"" alt=""Shopping Cart"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderStatusCode.OrderVoided
                sbStatus.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Voided"" width=""20"" height=""20"">&nbsp;")
        End Select

        'status
        Select Case thisOrder.PaymentStatus
            ' Each payment icon ends with a non-breaking space so the shipping icon that follows
            ' stays separated.
            Case Core.Orders.OrderPaymentStatus.PaymentAuthorized
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentAuthorized.gif"" border=""0"" alt=""Pending/Authorized"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderPaymentStatus.PaymentComplete
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentComplete.gif"" border=""0"" alt=""Paid/Received"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderPaymentStatus.PaymentNone
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentNone.gif"" border=""0"" alt=""Unpaid"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderPaymentStatus.Other
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentError.gif"" border=""0"" alt=""Payment Error"" width=""20"" height=""20"">&nbsp;")
        End Select

        Select Case thisOrder.ShippingStatus
            ' An order with nothing to ship shows alt text "Unknown".
            Case Core.Orders.OrderShippingStatus.NothingToShip
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingNone.gif"" border=""0"" alt=""Unknown"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderShippingStatus.Unshipped
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingUnshipped.gif"" border=""0"" alt=""Unshipped"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderShippingStatus.Partially
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingPartially.gif"" border=""0"" alt=""Partially Shipped"" width=""20"" height=""20"">&nbsp;")
            Case Core.Orders.OrderShippingStatus.Shipped
                sbStatus.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingShipped.gif"" border=""0"" alt=""Shipped"" width=""20"" height=""20"">&nbsp;")
        End Select

        ' Assigning rather than appending means repeated LoadOrder calls do not stack icons.
        StatusField.Text = sbStatus.ToString

    End Sub

    ''' <summary>
    ''' Fills one package row: the destination address, the carrier dropdown, the tracking number,
    ''' the UPS shipping link, the requested method name and a nested grid of the package's items.
    ''' Header, footer and separator rows are skipped by the item-type check.
    ''' </summary>
    Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then

            ' DataKeys holds the row's package ID, read here as text and converted with CInt. The
            ' package is then fetched fresh by that ID.
            Dim nPackageID As String = CType(Me.PackageList.DataKeys(e.Item.ItemIndex), String)
            Dim thisPackage As Shipping.Package = Core.ShippingServices.Packages.GetPackageByID(CInt(nPackageID))

            ' When no package is found for the key, the row's controls keep their template
            ' defaults.
            If Not thisPackage Is Nothing Then
                Dim PackageAddress As Label = CType(e.Item.FindControl("PackageShipAddress"), Label)
                If Not (PackageAddress Is Nothing) Then
                    PackageAddress.Text = ContactServices.Addresses.ToHtmlString(thisPackage.DestinationAddress)
                End If
                Dim trackbyfield As TorriTra.WebControls.SelectDropDownList = CType(e.Item.FindControl("TrackByField"), TorriTra.WebControls.SelectDropDownList)
                If Not (trackbyfield Is Nothing) Then
                    ' Maps the package's shipping method to a carrier value in the dropdown. UPS
                    ' methods select "0", Canada Post "1" and Purolator "2". DHL methods and Other
                    ' select "3", while None and any unlisted method select "4". btnSubmit_Click
                    ' reads these same values back.
                    Select Case thisPackage.ShippingType
                        Case Shipping.ShippingMethodType2.DHLExpressDomestic
                            trackbyfield.SelectByValue("3")
                        Case Shipping.ShippingMethodType2.DHLGroundDomestic
                            trackbyfield.SelectByValue("3")
                        Case Shipping.ShippingMethodType2.DHLGroundExpressUS
                            trackbyfield.SelectByValue("3")
                        Case Shipping.ShippingMethodType2.DHLExpressUS
                            trackbyfield.SelectByValue("3")
                        Case Shipping.ShippingMethodType2.DHLExpressInternational
                            trackbyfield.SelectByValue("3")

                            'CanadaPost
                        Case Shipping.ShippingMethodType2.CanadaPostAirUS
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostPriorityDomestic
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpeditedInternational
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostRegularInternational
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostSPDomestic
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpressDomestic
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpeditedUS
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpressInternational
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpressUS
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostAirInternational
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostSurfaceUS
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostPADomestic
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostSurfaceInternational
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostExpeditedDomestic
                            trackbyfield.SelectByValue("1")
                        Case Shipping.ShippingMethodType2.CanadaPostRegularDomestic
                            trackbyfield.SelectByValue("1")

                        Case Shipping.ShippingMethodType2.Other
                            trackbyfield.SelectByValue("3")
                        Case Shipping.ShippingMethodType2.None
                            trackbyfield.SelectByValue("4")
                        Case Shipping.ShippingMethodType2.DHLGroundInternational
                            trackbyfield.SelectByValue("3")

                            'UPS
                        Case Shipping.ShippingMethodType2.UPSWorldWideExpedited
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPS2ndDayAir
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSNextDayAirEarlyAM
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPS3DaySelect
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSstandard
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSTodayExpress
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSSaver
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSfreightLTLUrgent
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSfreightLTLGuaranteed
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSWorldWideExpressPlus
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSNextDayAir
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSExpressEarly
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSWorldWideExpressSaver
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSNextDayAirSaver
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSfreightLTL
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSGround
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSWorldWideExpress
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPS2ndDayAirAM
                            trackbyfield.SelectByValue("0")
                        Case Shipping.ShippingMethodType2.UPSTodayStandard
                            trackbyfield.SelectByValue("0")

                            'Purolator
                        Case Shipping.ShippingMethodType2.PurolatorExpressEnvelope
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorExpress1030AM
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorGround
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorExpressPack
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorExpressBox
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorExpress
                            trackbyfield.SelectByValue("2")
                        Case Shipping.ShippingMethodType2.PurolatorExpress9AM
                            trackbyfield.SelectByValue("2")

                        Case Else
                            trackbyfield.SelectByValue("4")

                    End Select
                End If

                ' Pre-fills the stored tracking number, so saving without edits writes the same
                ' value back unless the carrier is "4".
                Dim trackingNumberField As System.Web.UI.WebControls.TextBox = CType(e.Item.FindControl("TrackingNumberField"), System.Web.UI.WebControls.TextBox)
                If Not trackingNumberField Is Nothing Then
                    trackingNumberField.Text = thisPackage.TrackingNumber
                End If

                Dim lnkShipByUPS As System.Web.UI.WebControls.HyperLink = CType(e.Item.FindControl("lnkShipByUPS"), System.Web.UI.WebControls.HyperLink)
                If Not lnkShipByUPS Is Nothing Then
                    ' Builds the UPS link. The OrderID parameter carries lblOrderNumber's text,
                    ' which is the completed order number set before binding, while oID carries
                    ' the internal ID. The return link is encoded twice: RedirectURL inside it
                    ' first, then the whole link. For example, "a.aspx?x=1" becomes
                    ' "a.aspx%3fx%3d1" inside, and the outer pass turns each "%" into "%25", so
                    ' both query strings survive the trip through the UPS page.
                    lnkShipByUPS.NavigateUrl = "orders_ship_UPS.aspx?PackageID=" & thisPackage.ID & "&oID=" & OrderID & "&OrderID=" & lblOrderNumber.Text & "&ReturnURL=" & Server.UrlEncode("orders_ship.aspx?id=" & OrderID & "&returnURL=" & Server.UrlEncode(RedirectURL))
                End If

                Dim ShippedByLabel As System.Web.UI.WebControls.Label = CType(e.Item.FindControl("RequestedShippingBy"), System.Web.UI.WebControls.Label)
                If Not ShippedByLabel Is Nothing Then
                    ' Shows the method the package was set up with, independent of the carrier
                    ' chosen in the dropdown.
                    ShippedByLabel.Text = thisPackage.ShippingMethodName
                End If

                ' Each package row has its own grid. The handler is attached before DataBind, so
                ' every item row is filled as it is created.
                Dim thisDataGrid As System.Web.UI.WebControls.DataGrid = CType(e.Item.FindControl("PackageItems"), System.Web.UI.WebControls.DataGrid)
                If Not thisDataGrid Is Nothing Then
                    AddHandler thisDataGrid.ItemDataBound, AddressOf PackageItems_ItemDataBound
                    thisDataGrid.DataSource = thisOrder.GetItemsForPackage(thisPackage.ID)
                    thisDataGrid.DataBind()
                End If

            End If

            thisPackage = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Fills one item row of a package grid: the display SKU goes into cell 1, and the name with an
    ''' optional description into cell 2. It also pre-sets either the quantity still to ship or the
    ''' action. PackageList_ItemDataBound attaches it to each grid.
    ''' </summary>
    Public Sub PackageItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        'sets the individual data on the item
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The grid is taken from sender because every package has its own grid instance; its
            ' DataKeys give the order item ID for the row.
            Dim nUserOrderID As String = CType(CType(sender, DataGrid).DataKeys(e.Item.ItemIndex), String)
            Dim thisItem As OrderItem = OrderServices.OrderItems.GetByID(CInt(nUserOrderID))
            If Not thisItem Is Nothing Then

                e.Item.Cells(1).Text = OrderServices.OrderItems.GetDisplaySKUForItem(thisItem)

                Dim sHTML As String = thisItem.DisplayName
                ' The description is appended after a line break only when it has non-space text.
                ' Both parts go into the cell as markup.
                If thisItem.DisplayDescription.Trim.Length > 0 Then sHTML &= "<br>" & thisItem.DisplayDescription

                e.Item.Cells(2).Text = sHTML
                Dim actionField As TorriTra.WebControls.SelectDropDownList = CType(e.Item.FindControl("ActionField"), TorriTra.WebControls.SelectDropDownList)
                Dim quantitytextbox As Web.UI.WebControls.TextBox = CType(e.Item.FindControl("QuantityField"), Web.UI.WebControls.TextBox)
                ' Pre-fills the quantity still unshipped; for example, Qty 5 with QtyShipped 2
                ' gives 3. A fully shipped item gets no quantity and the action "2", which
                ' btnSubmit_Click treats as subtracting from the shipped count.
                If thisItem.Qty > thisItem.QtyShipped Then 'let them ship more.
                    If Not quantitytextbox Is Nothing Then
                        quantitytextbox.Text = CStr(thisItem.Qty - thisItem.QtyShipped)
                    End If
                Else
                    If Not actionField Is Nothing Then
                        actionField.SelectByValue("2")
                    End If

                End If

            End If


            thisItem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Uses the stored return URL when present, checking it again with IsLocalUrl. Otherwise it
    ''' goes to this order's details page, or to the order list when no order ID is known.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnContinue.Click
        If RedirectURL.Length > 0 AndAlso IsLocalUrl(RedirectURL) Then
            Response.Redirect(RedirectURL)
        ElseIf OrderID > 0 Then
            Response.Redirect("Orders_Details.aspx?id=" & OrderID)
        Else
            Response.Redirect("Orders_default.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Saves every package row. Each package gets the current time as ship date, plus the carrier
    ''' and tracking number from its row; then each item's shipped count is updated from its action
    ''' and quantity fields. Once all rows are saved, the order's shipping and completion statuses
    ''' are recomputed and the page is reloaded.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSubmit.Click

        'Run through data list, get shipping options and shipping method update shippingpackage, saves any changes
        For Each packageitem As DataListItem In Me.PackageList.Items
            If packageitem.ItemType = ListItemType.AlternatingItem Or packageitem.ItemType = ListItemType.Item Then

                ' The same package ID the binding handler read, taken from DataKeys as an Integer
                ' this time.
                Dim nPackageID As Integer = CType(Me.PackageList.DataKeys(packageitem.ItemIndex), Integer)
                Dim thisPackage As TorriTra.IXNOTRO.Core.Shipping.Package = TorriTra.IXNOTRO.Core.ShippingServices.Packages.GetPackageByID(nPackageID)
                If Not thisPackage Is Nothing Then
                    ' Every package found gets a new ship date on each submit, whatever carrier is
                    ' selected.
                    thisPackage.ShipDate = Date.Now

                    Dim trackbyfield As TorriTra.WebControls.SelectDropDownList = CType(packageitem.FindControl("TrackByField"), TorriTra.WebControls.SelectDropDownList)
                    Dim trackingnumber As Web.UI.WebControls.TextBox = CType(packageitem.FindControl("TrackingNumberField"), TextBox)
                    If Not trackbyfield Is Nothing Then
                        ' The current method's integer value, compared below with the block of
                        ' codes belonging to the chosen carrier.
                        Dim ShipType As Object = Convert.ToInt32(thisPackage.ShippingType)
                        ' The dropdown value is compared as a number. For carriers 0 to 2, the
                        ' method is kept when its value already lies in that carrier's block, and
                        ' otherwise replaced by the fixed method shown. For example, a method
                        ' value of 2350 with carrier 0 becomes UPSGround because 2350 > 2299.
                        ' Values 3 and 4 both set the method to None.
                        Select Case trackbyfield.SelectedValue
                            Case 0 'UPS 
                                If ShipType < 2200 Or ShipType > 2299 Then 'when type doesn't match, force it to first
                                    thisPackage.ShippingType = Shipping.ShippingMethodType2.UPSGround
                                End If
                            Case 1 'Canada Post 
                                If ShipType < 2100 Or ShipType > 2199 Then 'when type doesn't match, force it to first
                                    thisPackage.ShippingType = Shipping.ShippingMethodType2.CanadaPostExpeditedUS
                                End If
                            Case 2 'Purolator 
                                If ShipType < 2300 Or ShipType > 2399 Then 'when type doesn't match, force it to first
                                    thisPackage.ShippingType = Shipping.ShippingMethodType2.PurolatorExpress
                                End If
                            Case 3
                                thisPackage.ShippingType = Shipping.ShippingMethodType2.None
                            Case 4
                                thisPackage.ShippingType = Shipping.ShippingMethodType2.None
                        End Select
                    End If
                    If Not trackingnumber Is Nothing Then
                        ' Carrier "4" stores the fixed text "Non-Trackable" and ignores the
                        ' textbox. Any other carrier saves the trimmed textbox text, even when it
                        ' is empty.
                        If CDbl(trackbyfield.SelectedValue) = 4 Then 'non trackable
                            thisPackage.TrackingNumber = "Non-Trackable"
                        Else
                            thisPackage.TrackingNumber = trackingnumber.Text.Trim
                        End If
                    End If
                    ' The package is saved before its items are processed, so a failure on an item
                    ' still leaves the package update in place.
                    TorriTra.IXNOTRO.Core.ShippingServices.Packages.Update(thisPackage)

                    Dim thisDataGrid As System.Web.UI.WebControls.DataGrid = CType(packageitem.FindControl("PackageItems"), System.Web.UI.WebControls.DataGrid)
                    If Not thisDataGrid Is Nothing Then
                        For Each shippingitem As DataGridItem In thisDataGrid.Items
                            If shippingitem.ItemType = ListItemType.AlternatingItem Or shippingitem.ItemType = ListItemType.Item Then

                                Dim nUserOrderID As Integer = CType(thisDataGrid.DataKeys(shippingitem.ItemIndex), Integer)
                                Dim thisItem As OrderItem = OrderServices.OrderItems.GetByID(nUserOrderID)
                                If Not thisItem Is Nothing Then
                                    Dim actionField As TorriTra.WebControls.SelectDropDownList = CType(shippingitem.FindControl("ActionField"), TorriTra.WebControls.SelectDropDownList)
                                    Dim quantitytextbox As Web.UI.WebControls.TextBox = CType(shippingitem.FindControl("QuantityField"), Web.UI.WebControls.TextBox)
                                    Dim nQty As Integer = 0
                                    ' A non-numeric or empty quantity counts as 0, which leaves
                                    ' the shipped count unchanged.
                                    If IsNumeric(quantitytextbox.Text) Then nQty = CInt(quantitytextbox.Text)
                                    ' Action "1" adds the quantity and keeps the result between 0
                                    ' and Qty; action "2" subtracts and stops at 0. For example,
                                    ' with Qty 5 and shipped 2: entering 4 under "1" gives 6,
                                    ' clamped to 5, and entering 3 under "2" gives -1, clamped to
                                    ' 0. Any other action leaves the count as it was.
                                    Select Case actionField.SelectedValue
                                        Case "1"
                                            thisItem.QtyShipped += nQty
                                            If thisItem.QtyShipped > thisItem.Qty Then
                                                thisItem.QtyShipped = thisItem.Qty
                                            End If
                                            If thisItem.QtyShipped < 0 Then
                                                thisItem.QtyShipped = 0
                                            End If
                                        Case "2"
                                            thisItem.QtyShipped -= nQty
                                            If thisItem.QtyShipped < 0 Then
                                                thisItem.QtyShipped = 0
                                            End If
                                    End Select
                                    ' Every item found is saved, even when its action changed
                                    ' nothing.
                                    OrderServices.OrderItems.Update(thisItem)
                                End If
                            End If
                        Next
                    End If

                End If
            End If

        Next
        ' Runs after all packages and items are saved, so both evaluations see the new shipped
        ' counts; shipping status is evaluated first, then completion.
        OrderServices.EvaluateOrderShippingStatus(OrderID)
        OrderServices.EvaluateOrderCompleteStatus(OrderID)
        ' Rebuilds the whole page from stored data, so the icons, totals and package rows show the
        ' saved state.
        LoadOrder()

    End Sub
End Class
