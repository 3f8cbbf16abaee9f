' Fills a packing slip for one order: the store logo and address, then each package with its
' destination, shipping method and items, then the items that ship in no package, plus the
' instructions and the order date. CurrentOrder, LoadOrder and LoadOrderByID all set _o, and
' LoadCurrentOrder reads it. Page load calls LoadCurrentOrder only on the first request. Each
' package row binds its own inner grid, which reuses the item-row handler of the non-package grid,
' and both handlers look up records by the grid's data keys.
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Shipping
Imports System.Web.UI.WebControls

Public Class PackingSlip
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblOrderNumber As System.Web.UI.WebControls.Label
    Protected WithEvents lblInstructions As System.Web.UI.WebControls.Label
    Protected WithEvents PackageList As System.Web.UI.WebControls.DataList
    Protected WithEvents NonShippingLabel As System.Web.UI.WebControls.Label
    Protected WithEvents NonPackageItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents StoreLogo As System.Web.UI.WebControls.Image
    Protected WithEvents StoreAddress As System.Web.UI.WebControls.Label
    Protected WithEvents lblOrderDate As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

#Region " Code Behind "
    ''' <summary>
    ''' Shared by the load methods and by PackageList_ItemDataBound, which reads each package's
    ''' items from it during binding.
    ''' </summary>
    Private _o As Order
    Public Property CurrentOrder() As Order
        Get
            Return _o
        End Get
        Set(ByVal Value As Order)
            _o = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            LoadCurrentOrder()
        End If
    End Sub

    Public Sub LoadOrderByID(ByVal orderID As Integer)
        ' The lookup result is passed on even when it is Nothing, and LoadCurrentOrder then fills
        ' only the logo and the address.
        _o = OrderServices.GetExistingOrder(orderID)
        LoadOrder(_o)
    End Sub
    Public Sub LoadOrder(ByRef ord As Order)
        _o = ord
        LoadCurrentOrder()
    End Sub
    Public Sub LoadCurrentOrder()
        ' Any exception is logged and swallowed, so a failure partway through leaves the slip
        ' partly filled.
        Try
            'Addresses
            StoreLogo.ImageUrl = ImageHelper.GetLogoImageURL
            ' This converts the URL fetched on the line above, so the two lines must stay in this
            ' order.
            StoreLogo.ImageUrl = ImageHelper.ConvertLocalImageToURL(StoreLogo.ImageUrl)
            StoreAddress.Text = ContactServices.Addresses.ToHtmlString(WebAppSettings.ContactAddress)
            If _o IsNot Nothing Then
                lblOrderNumber.Text = "Order Number " & _o.CompletedOrderID
                'Items by package
                If _o.Packages.Length > 0 Then
                    PackageList.Visible = True
                    PackageList.DataSource = _o.Packages
                    PackageList.DataBind()
                End If
                'Non shipping items
                If _o.GetNonShippingItems.Count > 0 Then
                    Me.NonPackageItems.DataSource = _o.GetNonShippingItems
                    Me.NonPackageItems.DataBind()
                    Me.NonShippingLabel.Visible = True
                Else
                    Me.NonShippingLabel.Visible = False
                End If

                ' Label.Text renders as raw markup, so the free-text instructions are encoded
                ' first.
                lblInstructions.Text = System.Web.HttpUtility.HtmlEncode(_o.Instructions)
                ' "g" gives the short date and short time of the current culture.
                lblOrderDate.Text = String.Format("{0:g}", _o.TimeOfOrder)

            End If
        Catch ex As Exception
            EventLog.LogEvent(ex)
        End Try
    End Sub


    'Display Product Name And SKU
    Public Sub NonPackageItems_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles NonPackageItems.ItemDataBound
        ' Header, footer and separator rows have no data key, so only data rows are looked up.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The key for row ItemIndex is the order item ID, which is converted through a string
            ' to an integer.
            Dim strItemID As String = CStr(CType(sender, DataGrid).DataKeys(e.Item.ItemIndex))
            Dim m_oi As OrderItem = OrderServices.OrderItems.GetByID(CInt(strItemID))
            If m_oi IsNot Nothing Then
                e.Item.Cells(1).Text = OrderServices.OrderItems.GetDisplaySKUForItem(m_oi)
                Dim strName As String = m_oi.DisplayName
                ' The description is joined to the name with no separator, so "Shirt" and "Red"
                ' give "ShirtRed".
                If m_oi.DisplayDescription.Trim.Length > 0 Then
                    strName &= m_oi.DisplayDescription
                End If
                e.Item.Cells(2).Text = strName
            End If
            m_oi = Nothing
        End If
    End Sub

    Private Sub PackageList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles PackageList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The key for this row is the package ID.
            Dim strPackageID As String = CStr(PackageList.DataKeys(e.Item.ItemIndex))
            Dim m_p As Package = ShippingServices.Packages.GetPackageByID(CInt(strPackageID))
            If m_p IsNot Nothing Then
                Dim lbl As Label = DirectCast(e.Item.FindControl("PackageShipAddress"), Label)
                If lbl IsNot Nothing Then
                    lbl.Text = ContactServices.Addresses.ToHtmlString(m_p.DestinationAddress)
                    lbl.Text &= "<br>Ship By: " & m_p.ShippingMethodName
                End If
                Dim g As DataGrid = DirectCast(e.Item.FindControl("PackageItems"), DataGrid)
                If g IsNot Nothing Then
                    ' Each inner grid shares this handler, so it must use the same key field and
                    ' column layout as NonPackageItems: the SKU in cell 1 and the name in cell 2.
                    AddHandler g.ItemDataBound, AddressOf NonPackageItems_ItemDataBound
                    g.DataSource = _o.GetItemsForPackage(m_p.ID)
                    g.DataBind()
                End If
            End If
            m_p = Nothing
        End If
    End Sub

#End Region
End Class
