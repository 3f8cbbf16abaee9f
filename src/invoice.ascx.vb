' Renders a printable summary of one order: store logo and address, order number, customer,
' instructions, shipped packages with their items, unshipped items, billing address, payments,
' coupons and totals. A host supplies the order through CurrentOrder, LoadOrder or LoadOrderByID.
' LoadOrder and LoadOrderByID render at once through LoadCurrentOrder, and Page_Load does the same
' on the first request using whatever order _o holds. Binding PackageList raises
' PackageList_ItemDataBound, which binds a nested grid for each package and attaches
' NonPackageItems_ItemDataBound to it, so packaged and unpackaged item rows are filled in by the
' same handler.
Imports System.Text
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.ContactServices
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core.Content

Public Class Invoice
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Protected WithEvents lblOrderNumber As System.Web.UI.WebControls.Label
    Protected WithEvents TimeOfOrderField As System.Web.UI.WebControls.Label
    Protected WithEvents BillingAddressField As System.Web.UI.WebControls.Label
    Protected WithEvents UsernameField As System.Web.UI.WebControls.Label
    Protected WithEvents PaymentMethodField As System.Web.UI.WebControls.Label
    Protected WithEvents PaymentInfoField As System.Web.UI.WebControls.Label
    Protected WithEvents Datagrid2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents CouponField As System.Web.UI.WebControls.Label
    Protected WithEvents SubTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents TaxTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents ShippingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents HandlingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents GiftWrappingTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents GrandTotalField As System.Web.UI.WebControls.Label
    Protected WithEvents lblInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents PackageList As System.Web.UI.WebControls.DataList
    Protected WithEvents NonPackageItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents StoreLogo As System.Web.UI.WebControls.Image
    Protected WithEvents StoreAddress As System.Web.UI.WebControls.Label

#End Region

    ''' <summary>
    ''' The order being shown; it is read by LoadCurrentOrder and again by PackageList_ItemDataBound
    ''' while the packages bind.
    ''' </summary>
    Private _o As Orders.Order

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting this renders nothing by itself; the labels are filled by Page_Load on the first
    ''' request or by a later LoadCurrentOrder call.
    ''' </summary>
    Public Property CurrentOrder() As Orders.Order
        Get
            Return (_o)
        End Get
        Set(ByVal Value As Orders.Order)
            _o = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped on postback, so a host that changes the order later must call one of the Load
        ' methods itself.
        If Not Page.IsPostBack Then
            LoadCurrentOrder()
        End If

    End Sub

    ''' <summary>
    ''' The fetched order replaces any order set earlier and is rendered immediately.
    ''' </summary>
    Public Sub LoadOrderByID(ByVal orderID As Integer)
        _o = OrderServices.GetExistingOrder(orderID)
        LoadOrder(_o)
    End Sub

    Public Sub LoadOrder(ByRef ord As Orders.Order)
        _o = ord
        LoadCurrentOrder()
    End Sub

    ''' <summary>
    ''' Requires _o to be set. Every step sits inside one Try, so an exception at any point, a
    ''' missing order included, stops rendering, leaves the remaining labels unchanged and shows
    ''' nothing to the user.
    ''' </summary>
    Public Sub LoadCurrentOrder()
        Try
            Dim A As StringBuilder
            StoreLogo.ImageUrl = ImageHelper.GetLogoImageURL
            ' The URL from GetLogoImageURL is passed through ConvertLocalImageToURL, and this
            ' second assignment replaces the first.
            StoreLogo.ImageUrl = ImageHelper.ConvertLocalImageToURL(StoreLogo.ImageUrl)
            StoreAddress.Text = Addresses.ToHtmlString(WebAppSettings.ContactAddress)

            Dim i, j As Integer

            lblOrderNumber.Text = _o.CompletedOrderID
            ' Text that customers enter, such as the user name, instructions and payment reference
            ' numbers, is HTML-encoded because Label.Text is rendered as raw markup.
            UsernameField.Text = System.Web.HttpUtility.HtmlEncode(_o.UserName)

            TimeOfOrderField.Text = _o.TimeOfOrder
            ' Instructions that are empty or only whitespace show "none".
            If _o.Instructions.Trim.Length > 0 Then
                lblInstructions.Text = System.Web.HttpUtility.HtmlEncode(_o.Instructions)
            Else
                lblInstructions.Text = "none"
            End If

            ' PackageList is made visible and bound only when the order has at least one package;
            ' otherwise its Visible property is not changed here.
            If (_o.Packages.Length > 0) Then

                PackageList.Visible = True
                PackageList.DataSource = _o.Packages
                PackageList.DataBind()

            End If

            ' Items not assigned to shipping go to the separate NonPackageItems grid, and that
            ' grid is not bound when there are none.
            If _o.GetNonShippingItems.Count > 0 Then

                NonPackageItems.DataSource = _o.GetNonShippingItems
                NonPackageItems.DataBind()

            End If

            BillingAddressField.Text = Addresses.ToHtmlString(_o.BillingAddress)
            PaymentMethodField.Text = ""
            ' Each record of type Payment adds "<br>", a method label, the amount and another
            ' "<br>". Records of other types are skipped, so an order whose records are all
            ' non-Payment gets an empty field rather than "none".
            If (_o.Payments.Length > 0) Then

                A = New StringBuilder
                For i = 0 To _o.Payments.Length - 1

                    If _o.Payments(i).PaymentType = TorriTra.IXNOTRO.Interfaces.PaymentRecordType.Payment Then
                        Select Case _o.Payments(i).PaymentMethod
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Cash
                                A.Append("<br>Cash ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Check
                                A.Append("<br>Check " & System.Web.HttpUtility.HtmlEncode(_o.Payments(i).CheckNumber) & " ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard
                                Select Case _o.Payments(i).CreditCardType
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Amex
                                        A.Append("<br>Amex ")
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.DinersClub
                                        A.Append("<br>Diner's Club ")
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Discover
                                        A.Append("<br>Discover ")
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.JCB
                                        A.Append("<br>JCB ")
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Mastercard
                                        A.Append("<br>Mastercard ")
                                    Case TorriTra.IXNOTRO.Interfaces.CreditCardType.Visa
                                        A.Append("<br>Visa ")
                                End Select
                                ' Only numbers longer than 14 characters get a masked tail. A
                                ' 16-character number yields Substring(12, 4), shown after the
                                ' card type as "-" plus its last four digits; shorter numbers show
                                ' only the card type.
                                If _o.Payments(i).CreditCardNumber.Length > 14 Then
                                    A.Append("-" & _o.Payments(i).CreditCardNumber.Substring((_o.Payments(i).CreditCardNumber.Length() - 4), 4) & " ")
                                Else
                                    A.Append("")
                                End If
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.GiftCertificate
                                A.Append("<br>Gift Cert. " & System.Web.HttpUtility.HtmlEncode(_o.Payments(i).GiftCertificateNumber) & " ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Other
                                A.Append("<br>Other ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PayPal
                                A.Append("<br>PayPal ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Telephone
                                A.Append("<br>Telephone ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Fax
                                A.Append("<br>Fax ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Email
                                A.Append("<br>Email ")
                            Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder
                                A.Append("<br>Purchase Order " & System.Web.HttpUtility.HtmlEncode(_o.Payments(i).PurchaseOrderNumber) & " ")
                        End Select
                        ' "{0:C}" uses the current culture's currency format; under en-US, 25.5
                        ' becomes $25.50.
                        A.Append(String.Format("{0:C}", _o.Payments(i).Amount))
                        A.Append("<br>")
                    End If
                Next
                PaymentMethodField.Text = A.ToString
                A = Nothing
            Else
                PaymentMethodField.Text = "none"
            End If

            ' This label is always emptied, because the payment details are written to
            ' PaymentMethodField.
            PaymentInfoField.Text = ""

            CouponField.Text = ""
            ' Each coupon code is encoded and followed by "<br>", one per line.
            If (_o.Coupons.Length = 0) Then
                CouponField.Text = "none"
            Else
                For j = 0 To _o.Coupons.Length - 1
                    CouponField.Text &= System.Web.HttpUtility.HtmlEncode(_o.Coupons(j)) & "<br>"
                Next
            End If

            ' All totals are read as stored on the order and are not recomputed from the lines.
            SubTotalField.Text = String.Format("{0:c}", _o.SubTotal)
            TaxTotalField.Text = String.Format("{0:c}", _o.TaxTotal)
            ShippingTotalField.Text = String.Format("{0:c}", _o.ShippingTotal)
            HandlingTotalField.Text = String.Format("{0:c}", _o.HandlingFee)
            GrandTotalField.Text = String.Format("{0:c}", _o.GrandTotal)
            GiftWrappingTotalField.Text = String.Format("{0:c}", _o.GiftWrapCharge)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handles rows of NonPackageItems and, through AddHandler, of each package's nested grid. It
    ''' reads the data key from the sender grid rather than from NonPackageItems, so it works for
    ''' either grid.
    ''' </summary>
    Public Sub NonPackageItems_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound

        ' Header, footer and separator rows have no data key, so only item and alternating rows
        ' are looked up.
        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then

            Dim itemKey As String = DirectCast(sender, DataGrid).DataKeys(e.Item.ItemIndex)
            ' If no item matches the key, the row keeps the values bound by the grid itself.
            Dim Itm As TorriTra.IXNOTRO.Core.Orders.OrderItem = OrderServices.OrderItems.GetByID(itemKey)
            If (Not Itm Is Nothing) Then


                ' Cells 0, 1, 2 and 4 are overwritten here, and cell 3 is left untouched.
                DirectCast(e.Item, TableRow).Cells(0).Text = OrderServices.OrderItems.GetDisplaySKUForItem(Itm)

                Dim ItemText As String = Itm.DisplayName

                ' Product Description 
                If (Itm.DisplayDescription.Trim().Length > 0) Then

                    ' The description is appended directly after the display name only when it has
                    ' non-blank text.
                    ItemText &= Itm.DisplayDescription

                End If

                DirectCast(e.Item, TableRow).Cells(1).Text = ItemText


                DirectCast(e.Item, TableRow).Cells(2).Text = _
                    String.Format("{0:c}", Itm.AdjustedSitePrice)

                DirectCast(e.Item, TableRow).Cells(4).Text = _
                           String.Format("{0:c}", Itm.LineTotal)
            End If
            Itm = Nothing

        End If

    End Sub

    Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound

        If (e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem) Then

            Dim itemKey As String = PackageList.DataKeys(e.Item.ItemIndex)
            Dim Pkg As Shipping.Package = ShippingServices.Packages.GetPackageByID(itemKey)
            If (Not Pkg Is Nothing) Then
                ' Handle the package info

                Dim PackageShipAddress As Label = DirectCast(e.Item.FindControl("PackageShipAddress"), Label)
                ' FindControl returns Nothing when the template lacks that control, so the address
                ' and the item grid are each skipped independently.
                If (Not PackageShipAddress Is Nothing) Then

                    PackageShipAddress.Text = Addresses.ToHtmlString(Pkg.DestinationAddress)
                    PackageShipAddress.Text &= "<br>Ship By: " & Pkg.ShippingMethodName

                End If

                ' Show the individual items shipped on that package
                Dim PackageItems As DataGrid = DirectCast(e.Item.FindControl("PackageItems"), DataGrid)
                If (Not PackageItems Is Nothing) Then
                    ' The handler is attached before DataBind so the nested rows are formatted
                    ' during that bind; each package row attaches it to its own new grid.
                    AddHandler PackageItems.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
                    ' Items are taken from _o by package ID, so _o must still be the order whose
                    ' Packages are being bound.
                    PackageItems.DataSource = _o.GetItemsForPackage(Pkg.ID)
                    PackageItems.DataBind()

                End If

            End If
            Pkg = Nothing

        End If

    End Sub

End Class
