' Admin report that lists the top products sold within a chosen start and end date. Page_Load
' calls CheckThisPage for the core and reporting permissions on every request. On the first
' request it does three things: it widens both date pickers, restores the last range from session
' state or defaults to the current month, and fills the grid. FillList is the one place the query
' runs. The Show, Today, This Month and This Year buttons and grid paging all reach it, the last
' three only after setting the pickers. FillList stores the chosen range in session, so a later
' first visit reopens on that range.
Imports System.Web.UI.WebControls
Imports System.Linq
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content


Partial Class reports_products
    Inherits BaseAdminPage

#Region " IXNOTRO Methods "

    <DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub


    ''' <summary>
    ''' Initializes the page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'This call is required by the Web Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Loads the page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.CorePermission)
        SOLNOROStore.CheckThisPage(Security.RolePermission.Reporting)

        If Not Me.Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' Each picker offers from fifty years before the current year to fifty years after it.
            startDate.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)
            endDate.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)
        End If


        If Not (Me.Page.IsPostBack) Then
            SetUserControlValues()
            FillList()
        End If

    End Sub

#End Region

    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnShow.Click
        FillList()
    End Sub

    Sub FillList()
        msg.Clear()

        ' The range is saved before the query runs, so it is kept even if the report fails.
        Session("AdminReportProductsStartDate") = startDate.SelectedDate
        Session("AdminReportProductsEndDate") = endDate.SelectedDate

        Dim dsGrid As DataTable
        Try
            ' The picked dates are converted to UTC using the server's local time zone before
            ' querying.
            dsGrid = ReportingServices.GetTopProducts(startDate.SelectedDate.ToUniversalTime, endDate.SelectedDate.ToUniversalTime)
            dgList.DataSource = dsGrid
            dgList.DataBind()
            ' The count is the number of rows returned, not the number on the current grid page.
            lblResponse.Text = "Top " & dsGrid.Rows.Count & " Products"
            dsGrid = Nothing
        Catch Exp As Exception
            msg.ShowException(Exp)
        End Try

    End Sub

    Sub SetUserControlValues()

        If Session("AdminReportProductsStartDate") <> Nothing Then
            startDate.SelectedDate = Session("AdminReportProductsStartDate")
        Else
            SetThisMonth()
        End If
        If Session("AdminReportProductsEndDate") <> Nothing Then
            endDate.SelectedDate = Session("AdminReportProductsEndDate")
        Else
            ' SetThisMonth sets both pickers, so when only the end date is missing from session
            ' the restored start date is replaced as well.
            SetThisMonth()
        End If

    End Sub

    Sub dgList_PageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles dgList.PageIndexChanged
        ' The new page index must be set before FillList rebinds, or the grid would redraw the old
        ' page.
        dgList.CurrentPageIndex = e.NewPageIndex
        FillList()
    End Sub

    Private Sub SetToday()
        ' Both ends get the same current moment.
        startDate.SelectedDate = System.DateTime.Now
        endDate.SelectedDate = System.DateTime.Now

    End Sub

    Private Sub SetThisMonth()
        ' The first of next month minus one day gives this month's last day, for example day 30 in
        ' a 30-day month.
        Dim firstDay As New Date(Now.Year, Now.Month, 1)
        Dim d As Date = firstDay.Date
        d = d.AddMonths(1)
        d = d.AddDays(-1)
        startDate.SelectedDate = firstDay
        endDate.SelectedDate = d

        firstDay = Nothing
        d = Nothing
    End Sub

    Private Sub SetThisYear()
        startDate.SelectedDate = New Date(Now.Year, 1, 1)
        endDate.SelectedDate = New Date(Now.Year, 12, 31)
    End Sub

    Private Sub btnToday_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnToday.Click
        SetToday()
        FillList()
    End Sub

    Private Sub btnThisMonth_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnThisMonth.Click
        SetThisMonth()
        FillList()
    End Sub

    Private Sub btnThisYear_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnThisYear.Click
        SetThisYear()
        FillList()
    End Sub

End Class
