' Runs an administrative order list. It fetches orders for a status filter and a date range, shows
' them newest first in a paged grid, and lets the user change status, void or print the ticked
' orders, or act on a single row. The filter, the date range and the page index live in session
' state through three properties, so they survive postbacks and later visits. On the first request
' Page_Load applies any mode or range from the query string, syncs the filter buttons and the
' range list, then calls RunSearch. Each event handler updates that state first and then calls
' RunSearch, whose DataBind fires dgOrders_ItemDataBound once per row. Row actions travel as
' numeric codes from the per-row list to ProcessAction, and bulk actions read the ticked rows
' through SelectedOrders.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Orders_Default
    Inherits Web.UI.Page

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage
    ''' <summary>
    ''' The grid's markup must keep this column order and key field. SelectedOrders reads column 0
    ''' as a row selector column and reads DataKeys as order IDs, and ItemDataBound writes into
    ''' cells 2, 4, 5 and 6.
    ''' </summary>
    Protected WithEvents dgOrders As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents DateRangeField As Global.TorriTra.WebControls.SelectDropDownList
    Protected WithEvents btnAll As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOnHold As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnProblem As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnUnPaid As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnUnshipped As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCompleted As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' btnMarkSelectedAs matches these values against the integer codes of the order status and
    ''' payment status enums and against the literal shipping codes 2000 to 2002. A value matching
    ''' none of them changes nothing.
    ''' </summary>
    Protected WithEvents UpdateStatusField As Global.TorriTra.WebControls.SelectDropDownList
    ''' <summary>
    ''' btnPrint_Click uses the values 7000, 7001 and 7002 to pick the packing slip, invoice and
    ''' admin record pages. Any other value falls back to the invoice page.
    ''' </summary>
    Protected WithEvents PrintTypeField As Global.TorriTra.WebControls.SelectDropDownList
    Protected WithEvents btnMarkSelectedAs As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnPrint As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Its click handler calls VoidOrder on each ticked order.
    ''' </summary>
    Protected WithEvents btnDeleteOrder As Global.MetaBuilders.WebControls.ConfirmedImageButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' The value is stored in session, so the chosen filter persists across postbacks and comes
    ''' back when the user returns to the page. With no stored value the filter is All.
    ''' </summary>
    Private Property SearchMode() As TorriTra.IXNOTRO.Core.Orders.OrderSearchMode
        Get
            If Not Session("SearchMode") Is Nothing Then
                Return CType(Session("SearchMode"), TorriTra.IXNOTRO.Core.Orders.OrderSearchMode)
            Else
                Return TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.All
            End If
        End Get
        Set(ByVal Value As TorriTra.IXNOTRO.Core.Orders.OrderSearchMode)
            Session("SearchMode") = Value
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the configured default range until a range is stored. The value is stored as
    ''' the enum and read back with CType.
    ''' </summary>
    Private Property SeachDateRange() As TorriTra.IXNOTRO.Core.Orders.OrderSearchDateRange
        Get
            If Not Session("SearchDateRange") Is Nothing Then
                Return CType(Session("SearchDateRange"), TorriTra.IXNOTRO.Core.Orders.OrderSearchDateRange)
            Else
                Return TorriTra.IXNOTRO.Core.WebAppSettings.DefaultOrderManagerDateRange
            End If
        End Get
        Set(ByVal Value As TorriTra.IXNOTRO.Core.Orders.OrderSearchDateRange)
            Session("SearchDateRange") = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero-based grid page index, kept in session so paging survives postbacks, and 0 when nothing
    ''' is stored. RunSearch may pull it back when the data shrinks.
    ''' </summary>
    Private Property SearchPage() As Integer
        Get
            If Not Session("OrderManagerCurrentPage") Is Nothing Then
                Return CType(Session("OrderManagerCurrentPage"), Integer)
            Else
                Return 0
            End If
        End Get
        Set(ByVal Value As Integer)
            Session("OrderManagerCurrentPage") = Value
        End Set
    End Property
#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        Call TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AllowBasicAdminAccess)
        ' Together with the call above, the page needs both basic admin access and order editing.
        ' Both checks sit outside the IsPostBack test, so they run on every request, postbacks
        ' included, before any handler touches orders.
        Call TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.EditOrders)

        ' Only the first request binds here. On postbacks the grid and controls come back from
        ' view state, and the event handlers decide whether to search again.
        If Not Page.IsPostBack Then

            Me.MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            ' Query string values override the stored filter or range and reset paging to the
            ' first page. CInt throws on a non-numeric value, and any integer is accepted and
            ' stored as the enum even if it names no member.
            If Not Request.Params("mode") Is Nothing Then
                SearchMode = CInt(Request.Params("mode"))
                SearchPage = 0
            End If
            If Not Request.Params("range") Is Nothing Then
                SeachDateRange = CInt(Request.Params("range"))
                SearchPage = 0
            End If

            ' The range list's values are the integer codes of the date range enum, so the stored
            ' range is turned into an integer and then a string to select the matching entry.
            ' DateRangeField_SelectedIndexChanged reverses the same mapping.
            DateRangeField.SelectByValue(CStr(CInt(SeachDateRange)))
            SetButtons()
            RunSearch()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. It asks OrderManagerSearch2 for the current
    ''' filter and range, sorts the table's default view newest first by TimeOfOrder, clamps the
    ''' stored page and binds, which runs dgOrders_ItemDataBound for each row. Every handler that
    ''' changes orders calls it last so the grid shows the updated data.
    ''' </summary>
    Private Sub RunSearch()
        Dim _dt As DataTable = TorriTra.IXNOTRO.Core.OrderServices.OrderHistory.OrderManagerSearch2(SearchMode, SeachDateRange)
        Dim dv As DataView = _dt.DefaultView
        If Not dv Is Nothing Then
            dv.Sort = "TimeOfOrder DESC"
        End If
        dgOrders.DataSource = dv
        ' The page index must be within the page count of the new data. Handlers that change the
        ' filter or date range reset SearchPage to 0 before calling this, because an old index can
        ' exceed the new page count. An index past the last page of the data is pulled back to
        ' the last page.
        If Not dv Is Nothing AndAlso SearchPage > 0 AndAlso SearchPage * dgOrders.PageSize >= dv.Count Then
            ' Worked case: 45 rows, PageSize 10, stored page 7. Since 7 * 10 = 70 >= 45, the page
            ' becomes (45 - 1) \ 10 = 4, the fifth and last page. With an empty view, (0 - 1) \ 10
            ' truncates to 0, and Math.Max also holds the index at 0.
            SearchPage = Math.Max(0, (dv.Count - 1) \ dgOrders.PageSize)
        End If
        ' The clamp above writes the stored value back, so the session and the grid agree on the
        ' page.
        dgOrders.CurrentPageIndex = SearchPage
        dgOrders.DataBind()
    End Sub

    ''' <summary>
    ''' Turns every filter image off first and then turns on only the one for the stored mode, so at
    ''' most one shows as selected. A mode outside these six cases leaves all six off.
    ''' </summary>
    Private Sub SetButtons()
        Me.btnAll.ImageUrl = "../images/buttons/admin/Manager/AllOff.gif"
        Me.btnCompleted.ImageUrl = "../images/buttons/admin/Manager/CompletedOff.gif"
        Me.btnOnHold.ImageUrl = "../images/buttons/admin/Manager/OnHoldOff.gif"
        Me.btnProblem.ImageUrl = "../images/buttons/admin/Manager/ProblemOff.gif"
        Me.btnUnPaid.ImageUrl = "../images/buttons/admin/Manager/UnPaidOff.gif"
        Me.btnUnshipped.ImageUrl = "../images/buttons/admin/Manager/UnShippedOff.gif"
        Select Case SearchMode
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.All
                Me.btnAll.ImageUrl = "../images/buttons/admin/Manager/AllOn.gif"
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.CompleteOrders
                Me.btnCompleted.ImageUrl = "../images/buttons/admin/Manager/CompletedOn.gif"
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.OnHoldOrders
                Me.btnOnHold.ImageUrl = "../images/buttons/admin/Manager/OnHoldOn.gif"
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.ProblemOrders
                Me.btnProblem.ImageUrl = "../images/buttons/admin/Manager/ProblemOn.gif"
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.UnpaidOrders
                Me.btnUnPaid.ImageUrl = "../images/buttons/admin/Manager/UnPaidOn.gif"
            Case TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.UnShippedOrders
                Me.btnUnshipped.ImageUrl = "../images/buttons/admin/Manager/UnshippedOn.gif"
        End Select
    End Sub

    ''' <summary>
    ''' Each of the six filter handlers follows this order: store the mode, reset paging because the
    ''' old index belongs to different data, redraw the button images, then search.
    ''' </summary>
    Private Sub btnAll_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAll.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.All
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    Private Sub btnOnHold_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOnHold.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.OnHoldOrders
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    Private Sub btnProblem_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnProblem.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.ProblemOrders
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    Private Sub btnUnPaid_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUnPaid.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.UnpaidOrders
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    Private Sub btnUnshipped_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUnshipped.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.UnShippedOrders
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    Private Sub btnCompleted_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCompleted.Click
        Me.SearchMode = TorriTra.IXNOTRO.Core.Orders.OrderSearchMode.CompleteOrders
        Me.SearchPage = 0
        SetButtons()
        RunSearch()
    End Sub

    ''' <summary>
    ''' A new range resets paging for the same reason the filter buttons do. SetButtons is not
    ''' needed here because the mode is unchanged.
    ''' </summary>
    Private Sub DateRangeField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateRangeField.SelectedIndexChanged
        Me.SeachDateRange = CType(CInt(Me.DateRangeField.SelectedValue), TorriTra.IXNOTRO.Core.Orders.OrderSearchDateRange)
        Me.SearchPage = 0
        RunSearch()
    End Sub

    ''' <summary>
    ''' The grid only reports the requested page and does not rebind itself. The index is therefore
    ''' stored and the data rebound through RunSearch.
    ''' </summary>
    Private Sub dgOrders_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgOrders.PageIndexChanged
        Me.SearchPage = e.NewPageIndex
        RunSearch()
    End Sub

    ''' <summary>
    ''' Runs once per grid row during the DataBind in RunSearch, and the item type test skips
    ''' header, footer and pager rows. For each data row it adds the customer's name link in cell 2,
    ''' writes a short date in cell 4, builds status icons in cell 5 and fills the per-row action
    ''' list in cell 6 according to the row's three statuses.
    ''' </summary>
    Private Sub dgOrders_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgOrders.ItemDataBound

        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then

            'Set customer name
            If TorriTra.IXNOTRO.Core.WebAppSettings.OrderManagerHideCustomerName = False Then
                ' The name comes from the BillingAddress column, which holds address XML. When
                ' FromXml returns False no name is added. Any exception is logged and swallowed,
                ' so one bad row does not stop the grid from binding.
                Try
                    'Try to get a person's name from the billing address.  If it fails we will not show a name.
                    Dim _billingAddressXml As String = CStr(DataBinder.Eval(e.Item.DataItem, "BillingAddress"))
                    Dim billingAddress As New TorriTra.IXNOTRO.Core.Contacts.Address
                    If billingAddress.FromXml(_billingAddressXml) Then
                        Dim _nameString As String = ""
                        _nameString = billingAddress.FirstName & " "
                        ' The middle initial is used only when it has non-blank text. For example,
                        ' first name A, a blank initial and last name B give "A B", while initial
                        ' C gives "A C B".
                        If (billingAddress.MiddleInitial.Trim.Length > 0) Then _nameString &= billingAddress.MiddleInitial & " "
                        _nameString &= billingAddress.LastName
                        Dim _nameLink As New HyperLink
                        _nameLink.NavigateUrl = "orders_details.aspx?id=" & DataBinder.Eval(e.Item.DataItem, "ID")
                        ' HyperLink.Text is written as raw markup, so the <br> renders as a line
                        ' break, while the name from stored data is HTML-encoded. The link is
                        ' appended after whatever cell 2 already renders.
                        _nameLink.Text = "<br>" & Server.HtmlEncode(_nameString)
                        e.Item.Cells(2).Controls.Add(_nameLink)
                    End If
                Catch ex As Exception
                    Call TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
                End Try
            End If

            'Set Date
            Dim _timeofOrder As DateTime = CDate(DataBinder.Eval(e.Item.DataItem, "TimeOfOrder"))
            ' ToLocalTime treats a stored value whose Kind is not Local as UTC and shifts it to
            ' the server's time zone. Month and day both come from the converted time, e.g. month
            ' 3, day 7 gives "Mar-7".
            e.Item.Cells(4).Text = ConvertMonthToString(_timeofOrder.ToLocalTime().Month) & "-" & _timeofOrder.ToLocalTime.Day


            'Set Status icons
            Dim _sb As New System.Text.StringBuilder
            ' The defaults are overwritten on the next line. The CType calls rely on the columns
            ' holding the enums' integer codes.
            Dim _orderStatus As TorriTra.IXNOTRO.Core.Orders.OrderStatusCode = TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess
            _orderStatus = CType(DataBinder.Eval(e.Item.DataItem, "StatusCode"), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode)

            Dim _paymentStatus As TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus = TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete
            _paymentStatus = CType(DataBinder.Eval(e.Item.DataItem, "PaymentStatus"), TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus)

            Dim _ShippingStstus As TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus = TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown
            _ShippingStstus = CType(DataBinder.Eval(e.Item.DataItem, "ShippingStatus"), TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus)

            ' Three independent Select Case blocks append the order, payment and shipping icons,
            ' in that order, into one string. A status matching no case adds no icon. Cancelled
            ' and Voided share the void image with different alt text.
            Select Case _orderStatus
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Cancelled
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Cancelled"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderComplete.gif"" border=""0"" alt=""Complete"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderInProcess.gif"" border=""0"" alt=""In Process"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderOnHold.gif"" border=""0"" alt=""On Hold"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderProblem.gif"" border=""0"" alt=""Problem Order"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Shopping
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/Cart.gif"" border=""0"" alt=""Shopping Cart"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Voided
                    _sb.Append("&nbsp;<img src=""../images/buttons/admin/RoundButtons/OrderVoid.gif"" border=""0"" alt=""Voided"" width=""20"" height=""20"">&nbsp;")
            End Select

            Select Case _paymentStatus
                Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.AuthorizedPendingReview
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentAuthorized.gif"" border=""0"" alt=""Pending/Authorized"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentComplete.gif"" border=""0"" alt=""Paid/Received"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentNone.gif"" border=""0"" alt=""Unpaid"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Problem
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/PaymentError.gif"" border=""0"" alt=""Payment Error"" width=""20"" height=""20"">&nbsp;")
            End Select

            Select Case _ShippingStstus
                Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingNone.gif"" border=""0"" alt=""Unknown"" width=""20"" height=""20"">&nbsp;")

                Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingUnshipped.gif"" border=""0"" alt=""Unshipped"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingPartially.gif"" border=""0"" alt=""Partially Shipped"" width=""20"" height=""20"">&nbsp;")
                Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped
                    _sb.Append("<img src=""../images/buttons/admin/RoundButtons/ShippingShipped.gif"" border=""0"" alt=""Shipped"" width=""20"" height=""20"">&nbsp;")
            End Select

            ' Setting Text replaces the cell's contents with the icon markup.
            e.Item.Cells(5).Text = _sb.ToString

            ' The action list is found by ID in cell 6 and rebuilt on every bind, so its entries
            ' follow the row's current statuses. The prompt and the separators carry value 0,
            ' which ProcessAction ignores. Every other value is a code ProcessAction handles, e.g.
            ' 1000 opens the order details.
            Dim ActionList As DropDownList = CType(e.Item.Cells(6).FindControl("ActionList"), DropDownList)
            If Not ActionList Is Nothing Then
                ActionList.Items.Clear()
                ActionList.Items.Add(New ListItem("- Select an Action -", "0")) '-----
                ActionList.Items.Add(New ListItem("---------------------------", "0")) '-----
                ActionList.Items.Add(New ListItem("View Order Details", "1000")) '-----
                ActionList.Items.Add(New ListItem("---------------------------", "0")) '-----

                '*Payment Actions
                Select Case _paymentStatus
                    ' Payment actions offer moves to other payment states. Value 3000 goes to the
                    ' receive payment page whether it is labelled for receiving payment or for
                    ' issuing credits. A payment status outside these four cases adds no payment
                    ' actions.
                    Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.AuthorizedPendingReview
                        ActionList.Items.Add(New ListItem("Receive Payment", "3000"))
                        ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
                        ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete
                        ActionList.Items.Add(New ListItem("Issue Credits", "3000"))
                        ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
                        ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete
                        ActionList.Items.Add(New ListItem("Receive Payment", "3000"))
                        ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
                        ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Problem
                        ActionList.Items.Add(New ListItem("Recieve Payment", "3000"))
                        ActionList.Items.Add(New ListItem("Mark Payment Pending", "3020"))
                        ActionList.Items.Add(New ListItem("Mark Unpaid", "3010"))
                        ActionList.Items.Add(New ListItem("Mark Paid", "3030"))
                End Select

                ActionList.Items.Add(New ListItem("---------------------------", "0")) '-----

                '* Ship Actions
                Select Case _ShippingStstus
                    ' Shipping actions leave out the move to the current state. For example, a
                    ' Shipped order gets only Mark Unshipped and Mark Part. Shipped, with no Ship
                    ' Items.
                    Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unknown
                        ActionList.Items.Add(New ListItem("Ship Items", "4000"))
                        ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
                        ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
                        ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped
                        ActionList.Items.Add(New ListItem("Ship Items", "4000"))
                        ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
                        ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped
                        ActionList.Items.Add(New ListItem("Ship Items", "4000"))
                        ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
                        ActionList.Items.Add(New ListItem("Mark Shipped", "4003"))
                    Case TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped
                        ActionList.Items.Add(New ListItem("Mark Unshipped", "4001"))
                        ActionList.Items.Add(New ListItem("Mark Part. Shipped", "4002"))
                End Select

                ActionList.Items.Add(New ListItem("---------------------------", "0")) '-----

                '*Edit and Order status actions
                Select Case _orderStatus
                    ' The current order status is likewise left out of its own list. Any other
                    ' status, such as Cancelled, Voided or Shopping, falls to Case Else and gets
                    ' every move.
                    Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess
                        ActionList.Items.Add(New ListItem("Edit Order", "5000")) '-----
                        ActionList.Items.Add(New ListItem("Mark On Hold", "5200")) '-----
                        ActionList.Items.Add(New ListItem("Mark Completed", "5003")) '-----
                        ActionList.Items.Add(New ListItem("Mark As Problem", "5100")) '-----
                    Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold
                        ActionList.Items.Add(New ListItem("Edit Order", "5000")) '-----
                        ActionList.Items.Add(New ListItem("Mark In Process", "5002")) '-----
                        ActionList.Items.Add(New ListItem("Mark Completed", "5003")) '-----
                        ActionList.Items.Add(New ListItem("Mark As Problem", "5100")) '-----
                    Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem
                        ActionList.Items.Add(New ListItem("Edit Order", "5000")) '-----
                        ActionList.Items.Add(New ListItem("Mark In Process", "5002")) '-----
                        ActionList.Items.Add(New ListItem("Mark On Hold", "5200")) '-----
                        ActionList.Items.Add(New ListItem("Mark Completed", "5003")) '-----
                    Case TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed
                        ActionList.Items.Add(New ListItem("Edit Order", "5000")) '-----
                        ActionList.Items.Add(New ListItem("Mark In Process", "5002")) '-----
                        ActionList.Items.Add(New ListItem("Mark On Hold", "5200")) '-----
                        ActionList.Items.Add(New ListItem("Mark As Problem", "5100")) '-----
                    Case Else
                        ActionList.Items.Add(New ListItem("Edit Order", "5000")) '-----
                        ActionList.Items.Add(New ListItem("Mark In Process", "5002")) '-----
                        ActionList.Items.Add(New ListItem("Mark On Hold", "5200")) '-----
                        ActionList.Items.Add(New ListItem("Mark Completed", "5003")) '-----
                        ActionList.Items.Add(New ListItem("Mark As Problem", "5100")) '-----
                End Select


                ActionList.Items.Add(New ListItem("---------------------------", "0")) '-----
                ' The print entries share codes 7000 to 7002 with PrintTypeField, and
                ' ProcessAction redirects them with a single-ID list.
                ActionList.Items.Add(New ListItem("Packing Slip", "7000"))
                ActionList.Items.Add(New ListItem("Print Invoice", "7001"))
                ActionList.Items.Add(New ListItem("Print Admin Receipt", "7002"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Month numbers 1 to 12 become three-letter English abbreviations. Any other value comes back
    ''' as its digits, e.g. 13 gives "13".
    ''' </summary>
    Private Function ConvertMonthToString(ByVal m As Integer) As String
        Dim theReturn As String = m.ToString
        Select Case m
            Case 1 : theReturn = "Jan"
            Case 2 : theReturn = "Feb"
            Case 3 : theReturn = "Mar"
            Case 4 : theReturn = "Apr"
            Case 5 : theReturn = "May"
            Case 6 : theReturn = "Jun"
            Case 7 : theReturn = "Jul"
            Case 8 : theReturn = "Aug"
            Case 9 : theReturn = "Sep"
            Case 10 : theReturn = "Oct"
            Case 11 : theReturn = "Nov"
            Case 12 : theReturn = "Dec"
        End Select
        Return theReturn
    End Function

    ''' <summary>
    ''' Builds a new list on each read from the row selector column in grid column 0. Each selected
    ''' index is mapped to its grid item and then to that item's data key, the order ID. With
    ''' nothing ticked the list is empty rather than Nothing. The handlers read it before RunSearch
    ''' rebinds, so the keys belong to the rows the user saw when ticking.
    ''' </summary>
    Private ReadOnly Property SelectedOrders() As ArrayList
        Get
            Dim theReturn As New ArrayList
            With CType(dgOrders.Columns(0), MetaBuilders.WebControls.RowSelectorColumn)
                For Each index As Integer In .SelectedIndexes
                    Dim aKey As String = dgOrders.Items(index).Cells(1).Text
                    theReturn.Add(dgOrders.DataKeys(dgOrders.Items(index).ItemIndex))
                Next
            End With
            Return theReturn
        End Get
    End Property


    ''' <summary>
    ''' Applies the one change chosen in UpdateStatusField to every ticked order, then searches
    ''' again so the grid shows the new statuses.
    ''' </summary>
    Private Sub btnMarkSelectedAs_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnMarkSelectedAs.Click
        msg.Clear()
        Dim _selectedOrders As ArrayList = Me.SelectedOrders
        If _selectedOrders Is Nothing Then
            msg.ShowWarning("Please select at least 1 order first.")
        ElseIf _selectedOrders.Count < 1 Then
            msg.ShowWarning("Please select at least 1 order first.")
        Else
            For i As Integer = 0 To (_selectedOrders.Count - 1)
                Dim _ChangeType As String = Me.UpdateStatusField.SelectedValue
                ' Select Case takes the first Case whose string equals the chosen value. Status
                ' and payment options are compared as their enums' integer codes, and shipping
                ' options use the fixed codes 2000, 2001 and 2002.
                Select Case _ChangeType
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.AuthorizedPendingReview, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.AuthorizedPendingReview)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete)
                    Case CStr(2000)
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped)
                    Case CStr(2001)
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped)
                    Case CStr(2002)
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped)
                    Case CStr(CType(TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Voided, Integer))
                        TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(CInt(_selectedOrders.Item(i)), TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Voided)
                End Select
            Next
        End If
        RunSearch()
    End Sub

    ''' <summary>
    ''' Calls VoidOrder once for each ticked order. With none ticked, the loop runs zero times and
    ''' the grid is only refreshed.
    ''' </summary>
    Private Sub btnDeleteOrder_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeleteOrder.Click
        msg.Clear()
        Dim _selectedOrders As ArrayList = Me.SelectedOrders
        For i As Integer = 0 To _selectedOrders.Count - 1
            Dim theOrderID As Integer = CInt(_selectedOrders.Item(i))
            'set as "order void"
            TorriTra.IXNOTRO.Core.OrderServices.VoidOrder(theOrderID)
        Next
        RunSearch()
    End Sub

    ''' <summary>
    ''' Joins the ticked IDs with commas, e.g. 12, 15 and 20 give "list=12,15,20", and redirects to
    ''' the print page chosen in PrintTypeField. Response.Redirect with one argument ends the
    ''' request, so the RunSearch below runs only after the warning.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPrint.Click
        msg.Clear()
        Dim _selectedOrders As ArrayList = Me.SelectedOrders
        If _selectedOrders Is Nothing Then
            msg.ShowWarning("Please select at least 1 order first")
        ElseIf _selectedOrders.Count < 1 Then
            msg.ShowWarning("Please select at least 1 order first")
        Else
            Dim sb As New System.Text.StringBuilder

            For i As Integer = 0 To (_selectedOrders.Count - 1)
                sb.Append(CInt(_selectedOrders.Item(i)))
                If i < (_selectedOrders.Count - 1) Then
                    sb.Append(",")
                End If
            Next

            Select Case Me.PrintTypeField.SelectedValue
                Case "7000"
                    Response.Redirect("orders_packingslip.aspx?list=" & sb.ToString)
                Case "7001"
                    Response.Redirect("orders_printinvoice.aspx?list=" & sb.ToString)
                Case "7002"
                    Response.Redirect("orders_printAdminOrderRecord.aspx?list=" & sb.ToString)
                Case Else
                    Response.Redirect("orders_printinvoice.aspx?list=" & sb.ToString)
            End Select
        End If

        RunSearch()
    End Sub

    ''' <summary>
    ''' The grid's Edit command acts as the row's go button, passing the row's chosen action code
    ''' and its order ID from DataKeys to ProcessAction. Redirecting actions end the request there.
    ''' For the others, the list is reset to its prompt and the grid is rebound so the row shows its
    ''' new status and actions.
    ''' </summary>
    Private Sub dgOrders_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgOrders.EditCommand
        Dim ActionList As DropDownList = CType(e.Item.Cells(6).FindControl("ActionList"), DropDownList)
        If Not ActionList Is Nothing Then
            Call ProcessAction(CInt(ActionList.SelectedValue), CInt(dgOrders.DataKeys(e.Item.ItemIndex)))
            ActionList.SelectedIndex = 0
        End If
        RunSearch()
    End Sub

    ''' <summary>
    ''' Maps the action codes built in dgOrders_ItemDataBound to work. Codes 1000, 3000, 4000, 5000
    ''' and 7000 to 7002 redirect with the order ID, and the pages for 3000, 4000 and 5000 also get
    ''' a ReturnURL back here. The remaining codes set payment, shipping or order status in place,
    ''' and codes with no case, including 0, do nothing.
    ''' </summary>
    Private Sub ProcessAction(ByVal actionID As Integer, ByVal orderID As Integer)
        Select Case actionID
            Case 1000
                Response.Redirect("Orders_details.aspx?id=" & CStr(orderID))
            Case 3000
                Response.Redirect("Orders_ReceivePayment.aspx?id=" & orderID & "&ReturnURL=Orders_Default.aspx")
            Case 3010
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Incomplete)
            Case 3020
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.AuthorizedPendingReview)
            Case 3030
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderPaymentStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderPaymentStatus.Complete)

            Case 4000
                Response.Redirect("Orders_ship.aspx?id=" & orderID & "&ReturnURL=Orders_Default.aspx")
            Case 4001
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Unshipped)
            Case 4002
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.PartiallyShipped)
            Case 4003
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderShippingStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderShippingStatus.Shipped)
            Case 5000
                Response.Redirect("Orders_edit.aspx?id=" & orderID & "&ReturnURL=Orders_Default.aspx")
            Case 5002
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.InProcess)
            Case 5003
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Completed)
            Case 5100
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.Problem)
            Case 5200
                TorriTra.IXNOTRO.Core.OrderServices.UpdateOrderStatus(orderID, TorriTra.IXNOTRO.Core.Orders.OrderStatusCode.OnHold)

            Case 7000
                Response.Redirect("orders_Packingslip.aspx?list=" & orderID)
            Case 7001
                Response.Redirect("orders_PrintInvoice.aspx?list=" & orderID)
            Case 7002
                Response.Redirect("orders_PrintAdminOrderRecord.aspx?list=" & orderID)
        End Select
    End Sub
End Class
