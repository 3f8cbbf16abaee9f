' Renders the admin home page as a dashboard of pending work. Each load first runs a permission
' check. It then runs a fixed sequence of status checks, each of which may append a row to one
' shared in-memory to-do table, and binds that table to a list. Headlines are then fetched and
' bound. The unpaid and unshipped checks also fill their own link text and a grid showing the
' first five matching orders. Two ItemDataBound handlers turn each bound row into a hyperlink,
' adding a client-side onClick script when one is supplied.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer
Imports BVSoftware.UPS.OnlineTools
Imports TorriTra.IXNOTRO.Core.Utilities
Imports TorriTra.WebControls.Library1

Public Class admindefault
    Inherits BaseAdminPage

#Region "Web Controls"
    Protected WithEvents lnkUnpaidOrders As System.Web.UI.WebControls.HyperLink
    Protected WithEvents dgUnpaid As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lnkUnshippedOrders As System.Web.UI.WebControls.HyperLink
    Protected WithEvents RemoteWindow1 As MetaBuilders.WebControls.RemoteWindow
    Protected WithEvents dgUnshipped As System.Web.UI.WebControls.DataGrid
    Protected WithEvents HyperLink1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink3 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink4 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents HyperLink5 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents HeadlinesList As System.Web.UI.WebControls.DataList

#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ToDoList As System.Web.UI.WebControls.DataList


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission check comes before any data is read, and it runs on postbacks as well as
        ' first requests.
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.DefaultPage})
        ' Meta content is assigned only on the first request, not on postbacks.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' The status checks and headlines run on every load, postbacks included, so the to-do
        ' list, grids and headlines are re-queried and rebound each time.
        RunStatusChecks()
        GetHeadlines()
    End Sub

    ''' <summary>
    ''' Returns only one page of rows by marking every row outside the window as deleted and then
    ''' accepting changes. Because dt is the same object as sourceTable, the caller's table is cut
    ''' down in place. Example: recordsPerPage 5 and pageNumber 1 give start 0 and end 4, so rows 0
    ''' to 4 stay. With pageNumber 2 the window is 5 to 9.
    ''' </summary>
    Private Function TrimDataTable(ByVal sourceTable As DataTable, ByVal recordsPerPage As Integer, ByVal pageNumber As Integer) As DataTable
        Dim dt As DataTable = sourceTable
        Dim startRowNumber As Integer = (recordsPerPage * (pageNumber - 1))
        Dim rowCounter As Integer = 0
        Dim endRowNumber As Integer = startRowNumber + recordsPerPage - 1
        For rowCounter = 0 To dt.Rows.Count - 1
            If rowCounter < startRowNumber Or rowCounter > endRowNumber Then
                dt.Rows(rowCounter).Delete()
            End If
        Next
        ' AcceptChanges is what actually removes the rows marked deleted, so the returned table
        ' holds only the rows in the window.
        dt.AcceptChanges()
        Return dt
    End Function

    Private Sub RunStatusChecks()
        Dim ToDoTable As New DataTable("ToDoList")
        ToDoTable.Columns.Add("Title", Type.GetType("System.String"))
        ToDoTable.Columns.Add("Link", Type.GetType("System.String"))
        ToDoTable.Columns.Add("OnClick", Type.GetType("System.String"))

        ' The call order fixes the order of rows in the to-do list. Each check adds at most one
        ' row. The unpaid and unshipped checks also set their link text and grids as a side
        ' effect.
        CheckForUnpaidOrders(ToDoTable)
        CheckForUnshippedOrders(ToDoTable)
        CheckForProblemOrders(ToDoTable)
        CheckForOnHoldOrders(ToDoTable)
        CheckForDefaultUsername(ToDoTable)
        CheckForNoCategories(ToDoTable)
        CheckForNoProducts(ToDoTable)
        CheckForPaymentMethods(ToDoTable)
        CheckForReviewsToModerate(ToDoTable)

        ToDoList.DataSource = ToDoTable
        ToDoList.DataBind()

    End Sub

    'Must process orders in this grouping
    Private Sub CheckForUnpaidOrders(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        ' Only orders in today's date range are counted here.
        resultsTable = OrderServices.OrderHistory.OrderManagerSearch2(Orders.OrderSearchMode.UnpaidOrders, Orders.OrderSearchDateRange.Today)
        ' A Nothing result adds no row and leaves the link text and grid unchanged.
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count > 0 Then
                Dim todoRow As DataRow = dt.NewRow()
                ' The count is read before TrimDataTable runs. Trimming shrinks this same table,
                ' so reading the count afterwards would give at most 5.
                todoRow.Item("Title") = "Process " & resultsTable.Rows.Count & " unpaid orders"
                todoRow.Item("Link") = "orders_default.aspx?mode=4&range=9"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
                lnkUnpaidOrders.Text = "View All " & resultsTable.Rows.Count & " Unpaid Orders"
                ' The grid shows only the first five orders. The link above gives the full count.
                dgUnpaid.DataSource = TrimDataTable(resultsTable, 5, 1)
                dgUnpaid.DataBind()
            Else
                lnkUnpaidOrders.Text = "No Unpaid Orders"
            End If
        End If
        resultsTable = Nothing
    End Sub

    'Check for unshipped orders
    Private Sub CheckForUnshippedOrders(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        ' Mirrors the unpaid check, but searches fully paid orders and fills the unshipped link
        ' and grid.
        resultsTable = OrderServices.OrderHistory.OrderManagerSearch2(Orders.OrderSearchMode.FullyPaidOrders, Orders.OrderSearchDateRange.Today)
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count > 0 Then
                Dim todoRow As DataRow = dt.NewRow()
                todoRow.Item("Title") = "Process " & resultsTable.Rows.Count & " unshipped orders"
                todoRow.Item("Link") = "orders_default.aspx?mode=5&range=9"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
                lnkUnshippedOrders.Text = "View All " & resultsTable.Rows.Count & " Orders To Be Shipped"
                dgUnshipped.DataSource = TrimDataTable(resultsTable, 5, 1)
                dgUnshipped.DataBind()

            Else
                lnkUnshippedOrders.Text = "No Orders To Be Shipped"
            End If
        End If
        resultsTable = Nothing

    End Sub

    'Need to review these orders
    Private Sub CheckForProblemOrders(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        ' Problem orders and on-hold orders only add a to-do row. They have no grid or link text
        ' of their own.
        resultsTable = OrderServices.OrderHistory.OrderManagerSearch2(Orders.OrderSearchMode.ProblemOrders, Orders.OrderSearchDateRange.Today)
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count > 0 Then
                Dim todoRow As DataRow = dt.NewRow()
                todoRow.Item("Title") = "Review " & resultsTable.Rows.Count & " problem orders"
                todoRow.Item("Link") = "orders_default.aspx?mode=3&range=9"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
            End If
        End If
        resultsTable = Nothing
    End Sub

    Private Sub CheckForOnHoldOrders(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        resultsTable = OrderServices.OrderHistory.OrderManagerSearch2(Orders.OrderSearchMode.OnHoldOrders, Orders.OrderSearchDateRange.Today)
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count > 0 Then
                Dim todoRow As DataRow = dt.NewRow()
                todoRow.Item("Title") = "Review " & resultsTable.Rows.Count & " orders on hold"
                todoRow.Item("Link") = "orders_default.aspx?mode=2&range=9"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
            End If
        End If
        resultsTable = Nothing
    End Sub

    'Default Username still in use
    Private Sub CheckForDefaultUsername(ByRef dt As DataTable)
        ' The comparison is case-insensitive because of ToLower, so any capitalisation of the
        ' default name triggers the reminder.
        If (SOLNOROStore.GetCurrentUser.UserName.ToLower() = "admin@store.example") Then
            Dim todoRow As DataRow = dt.NewRow()
            todoRow("Title") = "Change your username from the default of admin@store.example for security"
            ' Link is "#" so that clicking runs the popup script instead of navigating away.
            todoRow("Link") = "#"
            ' The lowercase "onClick" key still resolves to the OnClick column, because DataTable
            ' column lookup falls back to a case-insensitive match.
            todoRow("onClick") = "JavaScript:window.open('GettingStartedEmail.aspx','GettingStartedEmail','width=500, height=400, menubar=no, scrollbars=yes, resizable=yes, status=no, toolbar=no')"
            dt.Rows.Add(todoRow)
        End If
    End Sub

    'No Categories Added
    Private Sub CheckForNoCategories(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        ' The row is added only when the returned list is empty. A Nothing result adds nothing.
        resultsTable = CatalogServices.Categories.ListChildCategories(0)
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count < 1 Then
                Dim todoRow As DataRow = dt.NewRow()
                todoRow.Item("Title") = "Add at least 1 category to your store"
                todoRow.Item("Link") = "products_categories.aspx"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
            End If
        End If
        resultsTable = Nothing
    End Sub

    'No Products Added
    Private Sub CheckForNoProducts(ByRef dt As DataTable)
        Dim resultsTable As DataTable
        ' As with categories, a product reminder appears only when the list comes back with zero
        ' rows.
        resultsTable = CatalogServices.Products.ListAllProducts()
        If (Not resultsTable Is Nothing) Then
            If resultsTable.Rows.Count < 1 Then
                Dim todoRow As DataRow = dt.NewRow()
                todoRow.Item("Title") = "Add at least 1 product to your store"
                todoRow.Item("Link") = "products_products.aspx"
                todoRow.Item("OnClick") = ""
                dt.Rows.Add(todoRow)
            End If
        End If
        resultsTable = Nothing
    End Sub

    'Reviews to moderate
    Private Sub CheckForReviewsToModerate(ByRef dt As DataTable)
        Dim reviewsDataSet As DataSet
        ' Only the first table of the returned DataSet is counted. A DataSet with no tables adds
        ' no row.
        reviewsDataSet = CatalogServices.ProductReviews.GetNotApprovedReviews()
        If (Not reviewsDataSet Is Nothing) Then
            If reviewsDataSet.Tables.Count > 0 Then
                If reviewsDataSet.Tables(0).Rows.Count > 0 Then
                    Dim todoRow As DataRow = dt.NewRow()
                    todoRow.Item("Title") = "Moderate " & reviewsDataSet.Tables(0).Rows.Count & " reviews."
                    todoRow.Item("Link") = "products_ReviewsToModerate.aspx"
                    todoRow.Item("OnClick") = ""
                    dt.Rows.Add(todoRow)
                End If
            End If
        End If
        reviewsDataSet = Nothing
    End Sub


    'At Least 1 Payment Method Selected
    Private Sub CheckForPaymentMethods(ByRef dt As DataTable)
        ' Any single enabled setting is enough. The reminder row is added only when all seven
        ' settings are False.
        Dim atLeastOnePayMethod As Boolean = False
        If WebAppSettings.PaymentEnabledCreditCard Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledPayPal Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledPurchaseOrder Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledTelephone Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledEmail Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledFax Then atLeastOnePayMethod = True
        If WebAppSettings.PaymentEnabledCheck Then atLeastOnePayMethod = True

        If Not atLeastOnePayMethod Then
            Dim todoRow As DataRow = dt.NewRow()
            todoRow.Item("Title") = "Select at least 1 active payment method"
            todoRow.Item("Link") = "configuration_payment.aspx"
            todoRow.Item("OnClick") = ""
            dt.Rows.Add(todoRow)
        End If
    End Sub

    'News headlines
    Private Sub GetHeadlines()
        Dim evdaNos As EvneZa.EvdaNos
        Dim dsHeadlines As DataSet
        ' Any exception from creating the source, fetching or binding is written as a trace
        ' warning. The headline list then stays unbound and the rest of the page still renders.
        Try
            evdaNos = New EvneZa.EvdaNos()
            dsHeadlines = evdaNos.GetGarbeTor2Headlines()
            evdaNos = Nothing
            HeadlinesList.DataSource = dsHeadlines
            HeadlinesList.DataBind()
        Catch ex As Exception
            Trace.Warn(ex.Message)
        End Try
        dsHeadlines = Nothing
    End Sub

    Private Sub HeadlinesList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles HeadlinesList.ItemDataBound
        ' Header, footer and separator items are skipped, because only data items carry a bound
        ' row.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim HeadlineLink As HyperLink = CType(e.Item.FindControl("HeadlineLink"), HyperLink)
            If Not HeadlineLink Is Nothing Then
                ' The row's ID is appended to the popup URL. The fixed window name makes repeated
                ' clicks reuse one popup window.
                HeadlineLink.Attributes.Add("onClick", "JavaScript:window.open('HeadlinePopup.aspx?id=" & e.Item.DataItem("ID") & "','CVV','width=400, height=400, menubar=no, scrollbars=yes, resizable=yes, status=no, toolbar=no')")
                HeadlineLink.Text = DataBinder.Eval(e.Item.DataItem, "Title")
                ' Setting NavigateUrl to "#" keeps the page in place while the onClick script
                ' opens the popup.
                HeadlineLink.NavigateUrl = "#"
            End If
        End If
    End Sub

    Private Sub ToDoList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles ToDoList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ToDoLink As HyperLink = CType(e.Item.FindControl("ToDoLink"), HyperLink)
            If Not ToDoLink Is Nothing Then
                Dim OnClickEvent As String = ""
                ' Every to-do row is given an OnClick value, either empty or a script, so Trim has
                ' a string to work on.
                OnClickEvent = DataBinder.Eval(e.Item.DataItem, "OnClick")
                ' Blank OnClick values add no attribute, so the link simply navigates to the row's
                ' Link value.
                If OnClickEvent.Trim.Length > 0 Then
                    ToDoLink.Attributes.Add("onClick", OnClickEvent)
                End If
                ToDoLink.Text = DataBinder.Eval(e.Item.DataItem, "Title")
                ToDoLink.NavigateUrl = DataBinder.Eval(e.Item.DataItem, "Link")
            End If
        End If
    End Sub

End Class
