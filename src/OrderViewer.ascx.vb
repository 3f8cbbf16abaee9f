' Renders a read-only summary of one order: its number, time, status, download links, packages
' with their items, items that don't ship, billing address, payments, coupons and totals. The host
' supplies the order through CurrentOrder, LoadOrder or LoadOrderByID, all of which fill the
' shared field that LoadCurrentOrder reads to set every label and bind both lists. On the first
' request Page_Load renders whatever order is already held, so it must be assigned before Load.
' Rows of both grids are formatted by ItemDataBound handlers that reload each item or package by
' its data key. Only the download key is kept in ViewState, for the download button's postback.
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.ContactServices
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.ShippingServices
Imports System.Text
Imports System.Web

Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' User Control for Mini Order View
''' </summary>
Partial Class OrderViewer
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds a reference to the current order
    ''' </summary>
    Private _o As Core.Orders.Order

    ''' <summary>
    ''' Gets or sets the current order for the control
    ''' </summary>
    Public Property CurrentOrder() As Core.Orders.Order
        Get
            ' The order lives only in this field and not in ViewState, so on a postback it is
            ' Nothing until the host sets it again.
            Return _o
        End Get
        Set(ByVal Value As Core.Orders.Order)
            _o = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes lblError directly, so reading it returns any text LoadCurrentOrder put
    ''' there, including appended exception text.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return lblError.Text
        End Get
        Set(ByVal Value As String)
            lblError.Text = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            DownloadButton.ImageUrl = Core.ImageHelper.GetThemedButton("Download.gif")
            PrintButton.Src = Core.ImageHelper.GetThemedButton("Print.gif")
            LoadCurrentOrder()
        End If

    End Sub
    ''' <summary>
    ''' Whatever GetExistingOrder returns is passed on; if it is Nothing, LoadCurrentOrder shows the
    ''' error message instead of order details.
    ''' </summary>
    Public Sub LoadOrderByID(ByVal orderID As Integer)
        _o = Core.OrderServices.GetExistingOrder(orderID)
        Me.LoadOrder(_o)
    End Sub
    ''' <summary>
    ''' The ByRef parameter is only read. If this runs before Load on a first request, the order is
    ''' rendered twice, and the second pass overwrites the same labels and rebinds the same lists.
    ''' </summary>
    Public Sub LoadOrder(ByRef ord As Core.Orders.Order)
        _o = ord
        LoadCurrentOrder()
    End Sub
    Public Sub LoadCurrentOrder()
        Try
            ' A missing order replaces lblError's text, while exceptions below append to it.
            If _o Is Nothing = False Then
                Me.lblOrderNumber.Text = "Order Number " & _o.CompletedOrderID
                Me.lblTime.Text = " - " & _o.TimeOfOrder.ToString
                Me.lblStatus.Text = Core.OrderServices.TranslateOrderCodesToFriendlyName(_o.StatusCode, _o.PaymentStatus, _o.ShippingStatus)
                ' With an empty key nothing is stored and the links keep their previous values.
                ' The panels below depend on the file lookup, not on this test.
                If _o.DownloadKey.Length > 0 Then
                    ViewState("DownloadKey") = _o.DownloadKey
                    downloadLink.NavigateUrl = Core.WebAppSettings.SiteStandardRoot & "downloadFiles.aspx?key=" & _o.DownloadKey
                    downloadLink.Text = Core.WebAppSettings.SiteStandardRoot & "downloadFiles.aspx?key=" & _o.DownloadKey
                    downloadLinkUnpaid.NavigateUrl = downloadLink.NavigateUrl
                    downloadLinkUnpaid.Text = downloadLink.Text
                End If
                ' Both panels are hidden first, so at most one is shown. If the key has files, a
                ' fully paid order gets the working panel and any other payment status gets the
                ' unpaid panel. With zero files, neither panel shows.
                DownloadPanel.Visible = False
                pnlDownloadUnPaid.Visible = False
                Dim dt As DataTable = Core.CatalogServices.Files.GetFilesForDownloadKey(_o.DownloadKey)
                If dt.Rows.Count > 0 Then
                    If _o.PaymentStatus = Core.Orders.OrderPaymentStatus.FullyPaid Then
                        DownloadPanel.Visible = True
                    Else
                        pnlDownloadUnPaid.Visible = True
                    End If
                End If


                'Packages
                If _o.Packages.Length > 0 Then
                    Me.PackageList.Visible = True
                    Me.PackageList.DataSource = _o.Packages
                    Me.PackageList.DataBind()
                End If
                'Non-Shipping-Items
                If _o.GetNonShippingItems.Count > 0 Then
                    Me.NonPackageItems.DataSource = _o.GetNonShippingItems
                    Me.NonPackageItems.DataBind()
                    Me.NonShippingLabel.Visible = True
                Else
                    Me.NonShippingLabel.Visible = False
                End If
                Me.lblBillAddress.Text = Core.ContactServices.Addresses.ToHtmlString(_o.BillingAddress)

                Dim i As Integer
                ' Cleared first so a repeat render doesn't keep old text. If Payments holds
                ' records but none is of type Payment, the label ends empty rather than "none".
                Me.lblPaymentMethod.Text = ""
                If _o.Payments.Length > 0 Then
                    Dim payNames As StringBuilder
                    payNames = New StringBuilder
                    For i = 0 To _o.Payments.Length - 1
                        ' Only records typed as Payment are listed; any other record type is
                        ' skipped entirely.
                        If _o.Payments(i).PaymentType = Interfaces.PaymentRecordType.Payment Then
                            Select Case _o.Payments(i).PaymentMethod
                                Case Interfaces.PaymentMethod.Cash
                                    payNames.Append("<br>Cash ")
                                Case Interfaces.PaymentMethod.Check
                                    ' Free-text numbers typed in for checks, gift certificates and
                                    ' purchase orders are HTML-encoded; the fixed labels are not.
                                    payNames.Append("<br>Check " & HttpUtility.HtmlEncode(_o.Payments(i).CheckNumber) & " ")
                                Case Interfaces.PaymentMethod.CreditCard
                                    Select Case _o.Payments(i).CreditCardType
                                        Case Interfaces.CreditCardType.AmericanExpress
                                            payNames.Append("<br>Amex ")
                                        Case Interfaces.CreditCardType.Diners
                                            payNames.Append("<br>Diner's Club ")
                                        Case Interfaces.CreditCardType.Discover
                                            payNames.Append("<br>Discover ")
                                        Case Interfaces.CreditCardType.JCB
                                            payNames.Append("<br>JCB ")
                                        Case Interfaces.CreditCardType.MasterCard
                                            payNames.Append("<br>Mastercard ")
                                        Case Interfaces.CreditCardType.Visa
                                            payNames.Append("<br>Visa ")
                                    End Select
                                    ' Only the last four characters are shown, and only for
                                    ' numbers longer than 14 characters. For example, a 16-digit
                                    ' number ending 1234 adds "1234 ", while a number of 14 or
                                    ' fewer characters adds nothing. A card type not listed above
                                    ' also adds no name, but the amount still follows.
                                    If _o.Payments(i).CreditCardNumber.Length > 14 Then
                                        payNames.Append(_o.Payments(i).CreditCardNumber.Substring(_o.Payments(i).CreditCardNumber.Length - 4, 4) & " ")
                                    Else
                                        payNames.Append("")
                                    End If
                                Case Interfaces.PaymentMethod.GiftCertificate
                                    payNames.Append("<br>Gift Cert. " & HttpUtility.HtmlEncode(_o.Payments(i).GiftCertificateNumber) & " ")
                                Case Interfaces.PaymentMethod.OtherPayment
                                    payNames.Append("<br>Other ")
                                Case Interfaces.PaymentMethod.PayPal
                                    payNames.Append("<br>PayPal ")
                                Case Interfaces.PaymentMethod.TelephoneCall
                                    payNames.Append("<br>Telephone ")
                                Case Interfaces.PaymentMethod.AuthorizeByFax
                                    payNames.Append("<br>Fax ")
                                Case Interfaces.PaymentMethod.AuthorizeByEmail
                                    payNames.Append("<br>Email ")
                                Case Interfaces.PaymentMethod.PurchaseOrder
                                    payNames.Append("<br>Purchase Order " & HttpUtility.HtmlEncode(_o.Payments(i).PurchaseOrderNumber) & " ")
                            End Select
                            ' Each listed payment ends as, for example, "<br>Visa 1234
                            ' $25.00<br>", formatted with the current culture's currency.
                            payNames.Append(String.Format("{0:C}", _o.Payments(i).Amount))
                            payNames.Append("<br>")
                        End If
                    Next
                    Me.lblPaymentMethod.Text = payNames.ToString
                    payNames = Nothing
                Else
                    lblPaymentMethod.Text = "none"
                End If
                Me.lblCoupon.Text = ""
                If _o.Coupons.Length = 0 Then
                    lblCoupon.Text = "none"
                Else
                    Dim i5 As Integer
                    For i5 = 0 To _o.Coupons.Length - 1
                        ' Each coupon code is encoded and followed by a line break.
                        Me.lblCoupon.Text += HttpUtility.HtmlEncode(_o.Coupons(i5)) & "<br>"
                    Next
                End If
                ' SubTotal is taken to be the amount after discounts, so the discount is added
                ' back for display. For example, SubTotal 90 and discounts 10 show "$100.00" and
                ' then "-$10.00" in a DiscountText span.
                If _o.OrderDiscountsTotal > 0 Then
                    Me.lblSubTotal.Text = String.Format("{0:c}", _o.SubTotal + _o.OrderDiscountsTotal)
                    Me.lblSubTotal.Text += "<br><span class=""DiscountText"">-"
                    Me.lblSubTotal.Text += String.Format("{0:c}", _o.OrderDiscountsTotal)
                    Me.lblSubTotal.Text += "</span>"
                Else
                    Me.lblSubTotal.Text = String.Format("{0:c}", _o.SubTotal)
                End If
                Me.lblTaxTotal.Text = String.Format("{0:c}", _o.TaxTotal)
                Me.lblHandlingTotal.Text = String.Format("{0:c}", _o.HandlingFee)
                ' Shipping follows the same pattern as the subtotal: the pre-discount amount
                ' first, then the discount on its own line.
                If _o.ShippingDiscountsTotal > 0 Then
                    Me.lblShippingTotal.Text = String.Format("{0:c}", _o.ShippingTotal + _o.ShippingDiscountsTotal)
                    Me.lblShippingTotal.Text += "<br><span class=""DiscountText"">-"
                    Me.lblShippingTotal.Text += String.Format("{0:c}", _o.ShippingDiscountsTotal)
                    Me.lblShippingTotal.Text += "</span>"
                Else
                    Me.lblShippingTotal.Text = String.Format("{0:c}", _o.ShippingTotal)
                End If
                ' The shipping method is taken from the first package only. With no packages the
                ' label keeps its previous text.
                If _o.Packages Is Nothing = False Then
                    If _o.Packages.Length > 0 Then
                        Dim p As Core.Shipping.Package = _o.Packages(0)
                        Me.lblShippingMethod.Text = p.ShippingMethodName
                        p = Nothing
                    End If
                End If
                Me.lblGrandTotal.Text = String.Format("{0:c}", _o.GrandTotal)
                Me.lblGiftWrapCharge.Text = String.Format("{0:c}", _o.GiftWrapCharge)
                ' Instructions are encoded because they are free text entered with the order.
                Me.lblInstructions.Text = HttpUtility.HtmlEncode(_o.Instructions)
            Else
                Me.lblError.Text = "There was an error while loading this order."
            End If
        Catch ex As Exception
            ' Appends the exception's message and source, so repeated failures accumulate. Labels
            ' after the failing step keep their earlier values.
            Me.lblError.Text &= "<br>" & ex.Message & ex.Source
        End Try
    End Sub

    Private Sub DownloadButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles DownloadButton.Click
        ' The key comes from ViewState, which LoadCurrentOrder set only for an order with a
        ' non-empty key. The URL is relative to the current page, unlike the displayed links,
        ' which use SiteStandardRoot. Passing True ends the current response.
        Response.Redirect("downloadFiles.aspx?key=" & Server.UrlEncode(CType(ViewState("DownloadKey"), String)), True)
    End Sub

    Public Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
        ' Only data rows are formatted; header, footer and separator rows are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            ' The key is read from the sender rather than from NonPackageItems, so the same
            ' handler also works for each package's nested grid. The item is reloaded by that ID
            ' instead of using the bound object.
            Dim s As String = CType(CType(sender, DataGrid).DataKeys(e.Item.ItemIndex), String)
            Dim oi As Core.Orders.OrderItem = Core.OrderServices.OrderItems.GetByID(CInt(s))
            If oi Is Nothing = False Then
                Dim strName As String = oi.DisplayName
                If oi.DisplayDescription.Trim.Length > 0 Then
                    strName &= "<br>" & oi.DisplayDescription
                End If
                ' Cells 0, 1, 3 and 4 are overwritten here; cell 2 keeps what the grid's markup
                ' binds.
                e.Item.Cells(0).Text = strName
                ' A higher original price is shown above the charged price. For example, 20
                ' against 15 renders "$20.00" in a ListPrice span, then "$15.00".
                If oi.OriginalBasePrice > oi.AdjustedSitePrice Then
                    Dim strPrice As String = "<span class=""ListPrice"">" & String.Format("{0:c}", oi.OriginalBasePrice) & "</span><br>"
                    strPrice &= String.Format("{0:c}", oi.AdjustedSitePrice)
                    e.Item.Cells(1).Text = strPrice
                Else
                    e.Item.Cells(1).Text = String.Format("{0:c}", oi.AdjustedSitePrice)
                End If
                e.Item.Cells(3).Text = String.Format("{0:c}", oi.LineTotal)
                ' The shipped quantity is shown only for items that ship. A tracking link is added
                ' only when something has shipped and the item's package has a non-blank tracking
                ' number.
                If oi.NonShipping = False Then
                    e.Item.Cells(4).Text = CStr(oi.QtyShipped)
                    If oi.QtyShipped > 0 Then
                        Dim p As Core.Shipping.Package = Core.ShippingServices.Packages.GetPackageByID(oi.PackageID)
                        If p Is Nothing = False Then
                            If p.TrackingNumber.Trim.Length > 0 Then
                                e.Item.Cells(4).Text &= "<br>" & Core.ShippingServices.GenerateTrackingLink(p.TrackingNumber, p.ShippingType)
                            End If
                        End If
                        p = Nothing
                    End If
                End If
            End If
            oi = Nothing
        End If
    End Sub

    Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            ' The package is reloaded by its key so its destination address and ID come from the
            ' shipping service.
            Dim s As String = CType(PackageList.DataKeys(e.Item.ItemIndex), String)
            Dim p As Core.Shipping.Package = Core.ShippingServices.Packages.GetPackageByID(CInt(s))
            If p Is Nothing = False Then
                Dim PackageShipAddress As Label = CType(e.Item.FindControl("PackageShipAddress"), Label)
                If PackageShipAddress Is Nothing = False Then
                    PackageShipAddress.Text = Core.ContactServices.Addresses.ToHtmlString(p.DestinationAddress)
                End If
                Dim pakItems As DataGrid = CType(e.Item.FindControl("PackageItems"), DataGrid)
                If pakItems Is Nothing = False Then
                    ' The shared row handler is attached before DataBind so package rows are
                    ' formatted like the non-shipping rows.
                    AddHandler pakItems.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
                    ' Items come from the held order, so _o must still be set when PackageList is
                    ' bound, which is the case when LoadCurrentOrder binds it.
                    pakItems.DataSource = _o.GetItemsForPackage(p.ID)
                    pakItems.DataBind()
                End If
            End If
            p = Nothing
        End If
    End Sub
End Class
