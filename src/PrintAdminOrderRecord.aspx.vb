Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Partial Class Orders_PrintAdminOrderRecord
    Inherits System.Web.UI.Page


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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, before any request value is read.
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminAccess)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ViewOrders)
        If Not Page.IsPostBack Then
            'Get start and end order parameters.

            If Request.Params("list") Is Nothing Then
                ' When no list is given, each bound defaults to 0 if start or end is missing or
                ' empty. A non-numeric value makes the Integer conversion throw. For example,
                ' start=100 and end=105 call LoadOrders(100, 105).
                Dim lowerID As Integer = 0
                Dim upperID As Integer = 0
                If Request.Params("start") = Nothing Then
                Else
                    lowerID = CType(Request.Params("start"), Integer)
                End If
                If Request.Params("end") = Nothing Then
                Else
                    upperID = CType(Request.Params("end"), Integer)
                End If
                LoadOrders(lowerID, upperID)
            Else
                'get order list
                Dim list As String = Request.Params("list")
                ' A list such as "12,15,20" yields three IDs, one per comma-separated entry. The
                ' list parameter takes precedence over start and end.
                Dim orderList() As String = list.Split(","c)
                LoadOrderList(orderList)
            End If
        End If
    End Sub

    Private Sub LoadOrders(ByVal startingOrder As Integer, ByVal endingOrder As Integer)

        Dim ds As DataSet = OrderServices.OrderHistory.FindOrderRange(startingOrder, endingOrder)
        ' With no DataSet or no tables, nothing is bound and the list renders empty.
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                DataList1.DataSource = ds.Tables(0)
                DataList1.DataBind()
            End If
        End If
        ds = Nothing
    End Sub

    Private Sub LoadOrderList(ByVal list() As String)
        ' Builds a one-column table of IDs so DataList1 binds the same way as for a range. Each
        ' entry is converted to Int32 when stored in the row, so a non-numeric entry throws.
        Dim tb As New DataTable("Orders")
        tb.Columns.Add("id", Type.GetType("System.Int32"))
        For index As Integer = 0 To list.Length - 1
            Dim row As DataRow = tb.NewRow
            row("id") = list(index)
            tb.Rows.Add(row)
        Next
        DataList1.DataSource = tb
        DataList1.DataBind()
    End Sub

    Private Sub DataList1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles DataList1.ItemDataBound
        ' Only data rows are handled, so header, footer and separator items are skipped. Each
        ' item's order ID comes from DataKeys at its index, and its nested AdminOrderRecord loads
        ' the full order itself.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim orderID As Integer = CType(DataList1.DataKeys(e.Item.ItemIndex), Integer)
            Dim orderControl As AdminOrderRecord = CType(e.Item.FindControl("AdminOrderRecord1"), AdminOrderRecord)
            If Not orderControl Is Nothing Then
                orderControl.LoadOrderByID(orderID)
            End If
        End If
    End Sub

    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        OnContinue()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        OnContinue()
    End Sub

    ''' <summary>
    ''' Shared by both buttons. It goes back to ReturnURL only when that passes IsLocalUrl, and
    ''' otherwise to Orders_Default.aspx.
    ''' </summary>
    Private Sub OnContinue()
        Dim returnUrl As String = Request.Params("ReturnURL")
        If returnUrl Is Nothing OrElse Not IsLocalUrl(returnUrl) Then
            Response.Redirect("Orders_Default.aspx")
        Else
            Response.Redirect(returnUrl)
        End If
    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        Dim u As Uri = Nothing
        If Not Uri.TryCreate(url, UriKind.Relative, u) Then
            Return False
        End If
        ' Tabs and line breaks are removed anywhere in the string, so "/<tab>/host" collapses to
        ' "//host" and is refused as well.
        Dim s As String = url.Trim().Replace("\", "/").Replace(vbTab, "").Replace(vbCr, "").Replace(vbLf, "")
        Return Not s.StartsWith("//")
    End Function
End Class
