' Shows one month of orders in an admin grid, with a totals footer, a summary label and a graph
' image for the same month. Page_Load checks two role permissions and, on the first request only,
' fills the month and year lists with today's date, loads the grid and points the graph at that
' month. The previous and next buttons move the selection by one month, rolling the year over, and
' then reload the grid and graph. FillList takes the totals from the last row that
' GetMonthlyOrders returns and deletes that row before binding, and dgList_ItemDataBound writes
' those totals into the footer while DataBind runs.
Option Explicit On

Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.WebControls

Public Class reports_sales
    Inherits BaseAdminPage

    ''' <summary>
    ''' The totals are set by FillList and read by dgList_ItemDataBound during the same DataBind;
    ''' they start at zero on each request, so the footer shows them only when FillList has run in
    ''' that request.
    ''' </summary>
    Dim TotalSub As Decimal = 0D
    Dim TotalShip As Decimal = 0D
    Dim TotalHandling As Decimal = 0D
    Dim TotalTax As Decimal = 0D
    Dim TotalGrand As Decimal = 0D
    Dim TotalCount As Integer = 0

#Region " Web Form Designer Generated Code "

    Protected WithEvents btnLast As ImageButton
    Protected WithEvents lstMonth As DropDownList
    Protected WithEvents lstYear As DropDownList
    Protected WithEvents btnNext As ImageButton
    Protected WithEvents btnShow As ImageButton
    Protected WithEvents imgGraph As Image
    Protected WithEvents lblResponse As Label
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

#Region " Member Variables "

    Protected WithEvents dgList As DataGrid

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceAdmin}))
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceReports}))

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Postbacks keep the lists and grid from view state, and each button handler reloads the
        ' data itself.
        If Not Page.IsPostBack Then
            SetUserControlValues()
            FillList()
            Me.SetImageURL(CStr(Date.Today.Month), CStr(Date.Today.Year))
        End If
    End Sub
    Private Sub dgList_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.EditCommand
        ' The row's data key is cast to a string and URL-encoded before it goes into the query
        ' string of the day report.
        Dim sDate As String = CStr(dgList.DataKeys(e.Item.ItemIndex))
        Response.Redirect("reports_sales_day.aspx?Date=" & Server.UrlEncode(sDate), True)
    End Sub
    Private Sub btnLast_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnLast.Click
        ' Stepping back from January selects December of the previous year, e.g. month "1", year
        ' "2020" becomes "12", "2019"; if that year is not in lstYear, SetYear finds no match and
        ' marks no item selected.
        If lstMonth.SelectedItem.Value = "1" Then
            Me.SetMonths("12")
            Dim iYear As Integer = Convert.ToInt32(lstYear.SelectedItem.Value)
            iYear = CInt(iYear - 1)
            Me.SetYear(iYear.ToString)
        Else
            ' Held as Object, so the subtraction below is late-bound; the result is still a whole
            ' number that matches a month value.
            Dim o As Object = Convert.ToInt32(lstMonth.SelectedItem.Value)
            o -= 1
            Me.SetMonths(o.ToString)
        End If
        FillList()
        Dim sMonth As String = lstMonth.SelectedItem.Value
        Dim sYear As String = lstYear.SelectedItem.Value
        Me.SetImageURL(sMonth, sYear)
    End Sub
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNext.Click
        ' Stepping forward from December selects January of the next year, e.g. "12", "2020"
        ' becomes "1", "2021".
        If lstMonth.SelectedItem.Value = "12" Then
            Me.SetMonths("1")
            Dim iYear As Integer = Convert.ToInt32(lstYear.SelectedItem.Value)
            iYear = CInt(iYear + 1)
            Me.SetYear(iYear.ToString)
        Else
            Dim o As Object = Convert.ToInt32(lstMonth.SelectedItem.Value)
            o += 1
            Me.SetMonths(o.ToString)
        End If
        FillList()
        Dim sMonth As String = lstMonth.SelectedItem.Value
        Dim sYear As String = lstYear.SelectedItem.Value
        Me.SetImageURL(sMonth, sYear)
    End Sub
    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnShow.Click
        ' Goes back to the first grid page so that a page index left over from an earlier month
        ' does not point past the new data.
        Me.dgList.CurrentPageIndex = 0
        FillList()
        Dim sMonth As String = lstMonth.SelectedItem.Value
        Dim sYear As String = lstYear.SelectedItem.Value
        Me.SetImageURL(sMonth, sYear)
    End Sub
    Public Sub FillList()
        Try
            'reset totals
            TotalSub = 0D
            ' Totals are zeroed first, so an empty result or a failed query leaves zeros in the
            ' label and footer.
            TotalShip = 0D
            TotalHandling = 0D
            TotalTax = 0D
            TotalGrand = 0D
            TotalCount = 0
            'Get DataTable
            Dim dt As DataTable = OrderServices.OrderHistory.GetMonthlyOrders(lstMonth.SelectedItem.Value, lstYear.SelectedItem.Value)
            Dim totalrows As Integer = dt.Rows.Count
            If totalrows > 0 Then
                ' The last row holds the month totals in columns SubTotal, ShipTotal,
                ' HandlingTotal, TaxTotal, OrderTotal and OrderCount, not a day's orders.
                TotalSub = CDec(dt.Rows(totalrows - 1)("SubTotal"))
                TotalShip = CDec(dt.Rows(totalrows - 1)("ShipTotal"))
                TotalHandling = CDec(dt.Rows(totalrows - 1)("HandlingTotal"))
                TotalTax = CDec(dt.Rows(totalrows - 1)("TaxTotal"))
                TotalGrand = CDec(dt.Rows(totalrows - 1)("OrderTotal"))
                TotalCount = CInt(dt.Rows(totalrows - 1)("OrderCount"))
                ' Deleting the row hides it from the table's default view, so the bound grid shows
                ' only the day rows and the totals appear only in the footer.
                dt.Rows(totalrows - 1).Delete()
            End If
            lblResponse.Text = "<b>" & TotalCount & "</b>"
            lblResponse.Text &= " Orders Totaling <b>"
            ' Uses the current culture's currency format, e.g. "12 Orders Totaling $1,234.50" in
            ' bold.
            lblResponse.Text &= String.Format("{0:c}", TotalGrand)
            lblResponse.Text &= "</b>"
            'Bind the datalist
            dgList.DataSource = dt
            ' Binding raises dgList_ItemDataBound for the footer, which reads the totals set
            ' above.
            dgList.DataBind()

        Catch Excep As Exception
            ' The exception is shown on the page and logged, and the page keeps running; the grid
            ' keeps whatever was bound before.
            msg.ShowException(Excep)
            'log event and continue
            EventLog.LogEvent(Excep)

        End Try
    End Sub
    Public Sub SetImageURL(ByVal sMonth As String, ByVal sYear As String)
        ' DateCode is a two-digit month followed by the year: month "3" with year "2020" gives
        ' "032020", and month "11" gives "112020".
        Dim sTemp As String = "reports_sales_graph.aspx?"
        sTemp &= "DateCode="
        If sMonth.Length < 2 Then
            sTemp &= "0"
        End If
        sTemp &= sMonth & sYear

        imgGraph.ImageUrl = sTemp
        sTemp = Nothing
    End Sub
#Region " User Control Functions "
    ''' <summary>
    ''' FillMonths and FillYears must run before SetMonths and SetYear, because those only select
    ''' items that already exist.
    ''' </summary>
    Public Sub SetUserControlValues()
        Dim dGiven As DateTime = Date.Today
        Me.FillMonths()
        Me.FillYears(dGiven.Year)
        Me.SetMonths(CStr(dGiven.Month))
        Me.SetYear(CStr(dGiven.Year))
    End Sub
    Public Sub FillMonths()
        Dim litJan As New ListItem
        Dim litFeb As New ListItem
        Dim litMar As New ListItem
        Dim litApr As New ListItem
        Dim litMay As New ListItem
        Dim litJun As New ListItem
        Dim litJul As New ListItem
        Dim litAug As New ListItem
        Dim litSep As New ListItem
        Dim litOct As New ListItem
        Dim litNov As New ListItem
        Dim litDec As New ListItem
        ' The values "1" to "12" are what SetMonths, the button handlers and GetMonthlyOrders work
        ' with; the text is only for display.
        litJan.Value = CStr(1)
        litFeb.Value = CStr(2)
        litMar.Value = CStr(3)
        litApr.Value = CStr(4)
        litMay.Value = CStr(5)
        litJun.Value = CStr(6)
        litJul.Value = CStr(7)
        litAug.Value = CStr(8)
        litSep.Value = CStr(9)
        litOct.Value = CStr(10)
        litNov.Value = CStr(11)
        litDec.Value = CStr(12)
        litJan.Text = "January"
        litFeb.Text = "February"
        litMar.Text = "March"
        litApr.Text = "April"
        litMay.Text = "May"
        litJun.Text = "June"
        litJul.Text = "July"
        litAug.Text = "August"
        litSep.Text = "September"
        litOct.Text = "October"
        litNov.Text = "November"
        litDec.Text = "December"
        ' Clearing first means a repeated call does not add the months twice.
        lstMonth.Items.Clear()
        lstMonth.Items.Add(litJan)
        lstMonth.Items.Add(litFeb)
        lstMonth.Items.Add(litMar)
        lstMonth.Items.Add(litApr)
        lstMonth.Items.Add(litMay)
        lstMonth.Items.Add(litJun)
        lstMonth.Items.Add(litJul)
        lstMonth.Items.Add(litAug)
        lstMonth.Items.Add(litSep)
        lstMonth.Items.Add(litOct)
        lstMonth.Items.Add(litNov)
        lstMonth.Items.Add(litDec)

        litJan = Nothing
        litFeb = Nothing
        litMar = Nothing
        litApr = Nothing
        litMay = Nothing
        litJun = Nothing
        litJul = Nothing
        litAug = Nothing
        litSep = Nothing
        litOct = Nothing
        litNov = Nothing
        litDec = Nothing
    End Sub
    Public Sub FillYears(ByVal iStart As Integer)
        Dim iCount As Integer
        ' Adds 21 years, from ten before iStart to ten after, e.g. 2020 gives 2010 to 2030; the
        ' list is not cleared first, so each call appends.
        For iCount = (iStart - 10) To (iStart + 10)
            Dim li As New ListItem
            li.Value = CStr(iCount)
            li.Text = iCount.ToString
            lstYear.Items.Add(li)
            li = Nothing
        Next
    End Sub
    Public Sub SetMonths(ByVal sVal As String)
        Dim I As Integer = 0
        ' Each item is set or cleared by comparing its value with sVal, so at most one item
        ' matches; with no match, none is marked selected.
        For I = 0 To lstMonth.Items.Count - 1
            If lstMonth.Items(I).Value = sVal Then
                lstMonth.Items(I).Selected = True
            Else
                lstMonth.Items(I).Selected = False
            End If
        Next
        I = Nothing
    End Sub
    Public Sub SetYear(ByVal sVal As String)
        Dim I As Integer = 0
        For I = 0 To lstYear.Items.Count - 1
            If lstYear.Items(I).Value = sVal Then
                lstYear.Items(I).Selected = True
            Else
                lstYear.Items(I).Selected = False
            End If
        Next
        I = Nothing
    End Sub


#End Region
    Private Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgList.ItemDataBound
        ' Only the footer row is filled: cell 1 gets the order count and cells 2 to 6 get the
        ' currency totals, in the grid's column order; cell 0 is left as it is.
        If e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(1).Text = CStr(TotalCount)
            e.Item.Cells(2).Text = String.Format("{0:C}", TotalSub)
            e.Item.Cells(3).Text = String.Format("{0:C}", TotalShip)
            e.Item.Cells(4).Text = String.Format("{0:C}", TotalHandling)
            e.Item.Cells(5).Text = String.Format("{0:C}", TotalTax)
            e.Item.Cells(6).Text = String.Format("{0:C}", TotalGrand)
        End If
    End Sub
End Class
