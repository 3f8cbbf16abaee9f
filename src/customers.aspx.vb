' Shows a paged grid of top customers for a chosen date range. On first load the date pickers get
' a wide year range, the range is set to the current month, and the report runs. The Today, This
' Month and This Year buttons reset the range and rebind. The Show button reruns the report with
' whatever dates are selected. FillList is the single path that queries and binds, and each bound
' row looks up its user by the row's data key to decide what to display.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.SOLNOROStore
Imports TorriTra.IXNOTRO.Core.ReportingServices

Public Class reports_customers
    Inherits BaseAdminPage

#Region " Windows Form Designer generated code "

    'Required by the Web Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        CheckThisPage(RolePermission.ViewEcommerceReports)
        ' Both permission checks run on every request, postbacks included, before any control is
        ' filled.
        CheckThisPage(RolePermission.ViewSiteReports)
        If Not Me.Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The pickers accept years from fifty before to fifty after the current year.
            startDate.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)
            endDate.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)
        End If

        If Not Page.IsPostBack Then
            ' The default range has to be set before the first report so the initial grid covers
            ' the current month.
            SetThisMonth()
            GenerateReport()
        End If
    End Sub

    Sub FillList()
        Try
            ' The grid binds to whatever the two pickers currently hold, so callers set the dates
            ' first; any exception is shown through the message control instead of failing the
            ' page.
            dgList.DataSource = GetTopCustomers(startDate.SelectedDate, endDate.SelectedDate)
            dgList.DataBind()
        Catch ex As Exception
            'Handles Exceptions from the middle tier.
            msg.ShowException(ex)
        End Try
    End Sub

    'RUN BTN
    Sub GenerateReport()
        FillList()
    End Sub

    Sub dgList_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgList.PageIndexChanged
        ' The new index must be stored before rebinding, because the grid displays the page chosen
        ' by CurrentPageIndex.
        dgList.CurrentPageIndex = e.NewPageIndex
        FillList()
    End Sub

    Sub dgList_Edit(ByVal s As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.EditCommand
        Dim userId As String = CStr(dgList.DataKeys(e.Item.ItemIndex))
        Response.Redirect("people_Users_edit.aspx?id=" & userId, True)
    End Sub

    Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgList.ItemDataBound
        Dim btnEdit As ImageButton
        Dim t As UserAccount
        ' Only data rows are handled; header, footer and pager rows pass through untouched.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            btnEdit = CType(e.Item.Cells(2).FindControl("EditButton"), ImageButton)
            Dim uid As Integer = CInt(dgList.DataKeys(e.Item.ItemIndex))
            t = MembershipServices.GetUserByID(uid)
            If t IsNot Nothing Then
                ' A name is shown only when the looked-up user's ID matches the row key, with the
                ' names HTML-encoded before being written into the cell. A missing or mismatched
                ' user is shown as Anonymous, and its edit button is hidden when found.
                If t.ID = uid Then
                    e.Item.Cells(0).Text = "<strong>" & Server.HtmlEncode(t.UserName) & "</strong><br>"
                    e.Item.Cells(0).Text &= Server.HtmlEncode(t.FirstName) & " " & Server.HtmlEncode(t.LastName)
                Else
                    e.Item.Cells(0).Text = "Anonymous"
                    If btnEdit IsNot Nothing Then
                        btnEdit.Visible = False
                    End If
                End If
            Else
                e.Item.Cells(0).Text = "Anonymous"
                If btnEdit IsNot Nothing Then
                    btnEdit.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnShow.Click
        GenerateReport()
    End Sub

    Private Sub SetToday()
        startDate.SelectedDate = Date.Now
        endDate.SelectedDate = Date.Now
    End Sub

    Private Sub SetThisMonth()
        Dim d1, d2 As Date
        ' For a 30-day month, the first day plus one month lands on the first of the next month,
        ' and stepping back one day gives the 30th, so the end date is the month's last day
        ' whatever its length.
        d1 = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
        d2 = d1.Date
        d2 = d2.AddMonths(1)
        d2 = d2.AddDays(-1)
        startDate.SelectedDate = d1
        endDate.SelectedDate = d2
        d1 = Nothing
        d2 = Nothing
    End Sub

    Private Sub SetThisYear()
        startDate.SelectedDate = New Date(Now.Year, 1, 1)
        endDate.SelectedDate = New Date(Now.Year, 12, 31)
    End Sub

    Private Sub btnToday_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnToday.Click
        SetToday()
        FillList()
    End Sub

    Private Sub btnThisMonth_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnThisMonth.Click
        SetThisMonth()
        FillList()
    End Sub

    Private Sub btnThisYear_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnThisYear.Click
        SetThisYear()
        FillList()
    End Sub

End Class
