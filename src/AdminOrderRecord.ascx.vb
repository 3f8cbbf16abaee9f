' Shows one order's full record in an admin view: order number, user, time, instructions, shipping
' packages with their items, non-shipping items, billing address, payments, coupons and totals.
' The order sits in `_o`. It is set through `CurrentOrder`, `LoadOrder` or `LoadOrderByID`, and
' `LoadCurrentOrder` copies it into the labels and grids. `Page_Load` renders only on the first
' request, so a caller who supplies the order later, or on a postback, must call `LoadOrder` or
' `LoadOrderByID` to get it shown. Each package row binds its own nested item grid, which reuses
' the same row handler as the non-package grid to fill in SKU, name, price and line total.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Public Class AdminOrderRecord
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' The order every loading and binding method reads; `LoadCurrentOrder` uses it without
    ''' checking for Nothing, so an unset order raises on the first access and only the Catch at the
    ''' end runs.
    ''' </summary>
    Dim _o As Orders.Order

    Protected WithEvents lblOrderNumber As System.Web.UI.WebControls.Label
    Protected WithEvents TimeOfOrderField As System.Web.UI.WebControls.Label
    Protected WithEvents BillingAddressField As System.Web.UI.WebControls.Label
    Protected WithEvents UsernameField As System.Web.UI.WebControls.Label
    Protected WithEvents PaymentMethodField As System.Web.UI.WebControls.Label
    Protected WithEvents PaymentInfoField As System.Web.UI.WebControls.Label
    Protected WithEvents PackageList As System.Web.UI.WebControls.DataList
    Protected WithEvents NonPackageItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents CouponField As System.Web.UI.WebControls.Label
    Protected WithEvents SubTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents TaxTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents ShippingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents HandlingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents GiftWrappingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents GrandTotalField As System.Web.UI.WebControls.Label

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
    ''' Setting the property only stores the order; nothing on screen changes until
    ''' `LoadCurrentOrder` runs.
    ''' </summary>
    Public Property CurrentOrder() As Orders.Order
        Get
            Return _o
        End Get
        Set(ByVal Value As Orders.Order)
            _o = Value
        End Set
    End Property

    ''' <summary>
    ''' On postbacks nothing is reloaded here, so whatever the controls already hold is what shows.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            LoadCurrentOrder()
        End If
    End Sub

    ''' <summary>
    ''' Fetches the order through `OrderServices`, then renders it at once, so this works at any
    ''' point in the page cycle.
    ''' </summary>
    Public Sub LoadOrderByID(ByVal orderID As Integer)
        _o = OrderServices.GetExistingOrder(orderID)
        Me.LoadOrder(_o)
    End Sub

    ''' <summary>
    ''' Stores the order and renders it immediately, whatever `IsPostBack` is.
    ''' </summary>
    Public Sub LoadOrder(ByRef ord As Orders.Order)
        _o = ord
        LoadCurrentOrder()
    End Sub

    ''' <summary>
    ''' Fields are filled in the order written; if any step throws, the fields after it keep their
    ''' previous text and the exception is only traced.
    ''' </summary>
    Public Sub LoadCurrentOrder()
        Try
            Me.lblOrderNumber.Text = _o.CompletedOrderID
            Me.UsernameField.Text = HttpUtility.HtmlEncode(_o.UserName)
            Me.TimeOfOrderField.Text = CStr(_o.TimeOfOrder)
            ' Instructions that are empty or only whitespace display as "none", but non-empty text
            ' is shown untrimmed and HTML-encoded.
            If (_o.Instructions.Trim.Length > 0) Then
                Me.lblInstructions.Text = HttpUtility.HtmlEncode(_o.Instructions)
            Else
                Me.lblInstructions.Text = "none"
            End If
            ' With no packages the list is neither bound nor made visible, so it keeps whatever
            ' visibility the markup gives it.
            If _o.Packages.Length > 0 Then
                Me.PackageList.Visible = True
                Me.PackageList.DataSource = _o.Packages
                Me.PackageList.DataBind()
            End If
            ' The grid is bound only when there is at least one non-shipping item;
            ' `GetNonShippingItems` is called once for the test and again for the data source.
            If _o.GetNonShippingItems().Count > 0 Then
                Me.NonPackageItems.DataSource = _o.GetNonShippingItems()
                Me.NonPackageItems.DataBind()
            End If
            Me.BillingAddressField.Text = ContactServices.Addresses.ToHtmlString(_o.BillingAddress)
            Me.PaymentMethodField.Text = ""
            If _o.Payments.Length > 0 Then
                Dim i As Integer
                Dim sb As New System.Text.StringBuilder
                For i = 0 To _o.Payments.Length - 1
                    ' Only records of type `PaymentOrCharge` are listed; any other record adds
                    ' nothing, not even its amount.
                    If _o.Payments(i).PaymentType = Interfaces.PaymentRecordType.PaymentOrCharge Then
                        Select Case _o.Payments(i).PaymentMethod
                            Case Interfaces.PaymentMethod.CreditCard
                                ' A card type not matched below gets no label, but its number,
                                ' expiry and holder name are still appended.
                                Select Case _o.Payments(i).CreditCardType
                                    Case Interfaces.CreditCardType.AmericanExpress
                                        sb.Append("<br>Amex ")
                                    Case Interfaces.CreditCardType.DinersClub
                                        sb.Append("<br>Diner's Club ")
                                    Case Interfaces.CreditCardType.Discover
                                        sb.Append("<br>Discover ")
                                    Case Interfaces.CreditCardType.JCB
                                        sb.Append("<br>JCB ")
                                    Case Interfaces.CreditCardType.MasterCard
                                        sb.Append("<br>Mastercard ")
                                    Case Interfaces.CreditCardType.Visa
                                        sb.Append("<br>Visa ")
                                End Select
                                sb.Append(_o.Payments(i).CreditCardNumber & "<br>")
                                ' Month and year are joined with a slash exactly as they convert
                                ' to text, with no padding.
                                sb.Append("Exp." & _o.Payments(i).CreditCardExpMonth & "/" & _o.Payments(i).CreditCardExpYear & "<br>")
                                sb.Append("Name: " & HttpUtility.HtmlEncode(_o.Payments(i).CreditCardHolder) & "<br>")

                            Case Interfaces.PaymentMethod.GiftCertificate
                                sb.Append("<br>Gift Cert. " & HttpUtility.HtmlEncode(_o.Payments(i).GiftCertificateNumber) & " ")

                            Case Interfaces.PaymentMethod.Other
                                sb.Append("<br>Other ")

                            Case Interfaces.PaymentMethod.PayPal
                                sb.Append("<br>PayPal ")

                            Case Interfaces.PaymentMethod.Telephone
                                sb.Append("<br>Telephone ")
                            Case Interfaces.PaymentMethod.FaxOrder
                                sb.Append("<br>Fax ")

                            Case Interfaces.PaymentMethod.EmailOrder
                                sb.Append("<br>Email ")
                            Case Interfaces.PaymentMethod.Cash
                                sb.Append("<br>Cash ")
                            Case Interfaces.PaymentMethod.Check
                                sb.Append("<br>Check " & HttpUtility.HtmlEncode(_o.Payments(i).CheckNumber) & "<br>")
                            Case Interfaces.PaymentMethod.PurchaseOrder
                                sb.Append("<br>Purchase Order " & HttpUtility.HtmlEncode(_o.Payments(i).PurchaseOrderNumber) & "<br>")

                        End Select
                        ' Every listed payment ends with its amount in the current culture's
                        ' currency format, for example 12.5 becomes "$12.50" under en-US, followed
                        ' by a line break.
                        sb.Append(String.Format("{0:C}", _o.Payments(i).Amount))
                        sb.Append("<br>")

                    End If

                Next
                Me.PaymentMethodField.Text = sb.ToString
                sb = Nothing
            Else
                Me.PaymentMethodField.Text = "none"
            End If
            Me.PaymentInfoField.Text = ""
            Me.CouponField.Text = ""
            ' Each coupon is HTML-encoded and followed by a line break; an empty coupon array
            ' shows "none".
            If _o.Coupons.Length = 0 Then
                Me.CouponField.Text = "none"
            Else
                Dim i As Integer
                For i = 0 To _o.Coupons.Length - 1
                    Me.CouponField.Text &= HttpUtility.HtmlEncode(_o.Coupons(i)) & "<br>"
                Next
            End If

            ' All totals use the current culture's currency format, the same as the payment
            ' amounts.
            Me.SubTotalField.Text = String.Format("{0:c}", _o.SubTotal)
            Me.TaxTotalField.Text = String.Format("{0:c}", _o.TaxTotal)
            Me.ShippingTotalField.Text = String.Format("{0:c}", _o.ShippingTotal)
            Me.HandlingTotalField.Text = String.Format("{0:c}", _o.HandlingFee)
            Me.GrandTotalField.Text = String.Format("{0:c}", _o.GrandTotal)
            Me.GiftWrappingTotalField.Text = String.Format("{0:c}", _o.GiftWrapCharge)


        Catch ex As Exception
            'record the exception so a partly filled record can be traced
            System.Diagnostics.Trace.WriteLine(ex.ToString(), "AdminOrderRecord")
        End Try
    End Sub

    ''' <summary>
    ''' Also handles every nested package grid, because `PackageList_ItemDataBound` attaches it
    ''' there, so the sender is cast to read that grid's own `DataKeys`. Header and footer rows are
    ''' skipped. The key is turned into an Integer and the item is fetched again by ID; if nothing
    ''' is found, the row keeps its bound values. Cells 0, 1, 2 and 4 are overwritten and cell 3 is
    ''' left as bound.
    ''' </summary>
    Public Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim strID As String = CStr(DirectCast(sender, DataGrid).DataKeys(e.Item.ItemIndex))
            Dim oitem As Orders.OrderItem = OrderServices.OrderItems.GetByID(CType(strID, Integer))
            If Not (oitem Is Nothing) Then
                e.Item.Cells(0).Text = OrderServices.OrderItems.GetDisplaySKUForItem(oitem)
                Dim displayName As String = oitem.DisplayName
                ' The description is appended directly after the name with no separator between
                ' them.
                If oitem.DisplayDescription.Trim.Length > 0 Then displayName &= oitem.DisplayDescription
                e.Item.Cells(1).Text = displayName
                e.Item.Cells(2).Text = String.Format("{0:c}", oitem.AdjustedSitePrice)
                e.Item.Cells(4).Text = String.Format("{0:c}", oitem.LineTotal)
            End If
            oitem = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each package row's data key is a package ID, and the package is fetched again from
    ''' `ShippingServices` for its address and shipping method.
    ''' </summary>
    Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim strID As String = CStr(PackageList.DataKeys(e.Item.ItemIndex))
            Dim pkg As Shipping.Package = ShippingServices.Packages.GetPackageByID(CType(strID, Integer))
            If Not (pkg Is Nothing) Then
                Dim l As Label = DirectCast(e.Item.FindControl("PackageShipAddress"), Label)
                If Not (l Is Nothing) Then
                    l.Text = ContactServices.Addresses.ToHtmlString(pkg.DestinationAddress)
                    ' The shipping method name follows the HTML address on its own line.
                    l.Text &= "<br>Ship By: " & pkg.ShippingMethodName
                End If
                Dim dg As DataGrid = DirectCast(e.Item.FindControl("PackageItems"), DataGrid)
                If Not (dg Is Nothing) Then
                    ' The handler is attached before `DataBind` so the nested grid's rows get the
                    ' same SKU, name and price formatting as the non-package grid.
                    AddHandler dg.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
                    ' Items are taken from `_o` by package ID, so the order must already be set
                    ' when the package list binds.
                    dg.DataSource = _o.GetItemsForPackage(pkg.ID)


                    dg.DataBind()
                End If
            End If
            pkg = Nothing
        End If
    End Sub

End Class
