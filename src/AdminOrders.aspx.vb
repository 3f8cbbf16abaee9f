' Admin page that searches orders by keyword, order status, payment status and an optional date
' range, and shows the matches in a grid. The search criteria are saved in session state each time
' a search runs. On a first (non-postback) load the page sets up its meta tags and date pickers
' and refills the controls from those saved values, but it does not search. Clicking Show runs
' FillList, which saves the criteria, queries the order history, sorts newest first, binds the
' grid and shows the count. Any error is shown on the page and logged.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports TorriTra.WebControls
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core

Partial Class AdminOrders
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "
    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, one after the other.
        SOLNOROStore.CheckThisPage(Core.Security.RolePermission.SystemSetup)
        SOLNOROStore.CheckThisPage(Core.Security.RolePermission.AccessOrders)

        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = Core.WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = Core.WebAppSettings.MetaDescription

            ' Both pickers offer ten years either side of the current year: for a current year Y,
            ' years Y-10 through Y+10, so 21 years.
            Me.FromDateField.SetYearRange(Date.Now.Year - 10, Date.Now.Year + 10)
            Me.ToDateField.SetYearRange(Date.Now.Year - 10, Date.Now.Year + 10)
            ' Runs only on the first load, so on postbacks the posted control values are kept
            ' instead of being overwritten by the saved ones.
            Me.SetUserControlValues()

        End If

    End Sub


    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnShow.Click
        Me.FillList()
    End Sub

    Public Sub FillList()
        Dim oCustomerOrders As Data.DataTable
        Dim oView As Data.DataView
        Dim EndDate As DateTime
        Me.msg.Clear()

        ' Set Search Parameters into sessions.
        Session("AdminOrderSearchKeyword") = Me.KeywordField.Text.Trim
        Session("AdminOrderSearchStatus") = Me.lstStatus.SelectedValue
        Session("AdminOrderSearchPaymentStatus") = Me.lstPaymentStatus.SelectedValue
        Session("AdminOrderSearchStartDate") = Me.FromDateField.SelectedDate
        Session("AdminOrderSearchEndDate") = Me.ToDateField.SelectedDate
        If Me.rbDateRange.Checked Then
            Session("AdminOrderSearchDateMode") = "range"
        Else
            Session("AdminOrderSearchDateMode") = "any"
        End If

        Try
            If Me.rbDateRange.Checked Then
                EndDate = Me.ToDateField.SelectedDate
                ' Moves the end to the last millisecond of the chosen day so orders from that
                ' whole day are included. For a date with no time part, midnight on the 5th
                ' becomes midnight on the 6th, then 23:59:59.999 on the 5th.
                EndDate = EndDate.AddDays(1)
                EndDate = EndDate.AddMilliseconds(-1)
                ' If either list's selected value is not numeric, the Integer conversion throws
                ' and the Catch below handles it.
                oCustomerOrders = Core.OrderServices.OrderHistory.PowerSearch(Me.KeywordField.Text.Trim, CType(Me.lstStatus.SelectedValue, Integer), CType(Me.lstPaymentStatus.SelectedValue, Integer), Me.FromDateField.SelectedDate, EndDate)
            Else
                ' "Any date" reuses the same search with a very wide window, from fifty years ago
                ' to Date.MaxValue.
                oCustomerOrders = Core.OrderServices.OrderHistory.PowerSearch(Me.KeywordField.Text.Trim, CType(Me.lstStatus.SelectedValue, Integer), CType(Me.lstPaymentStatus.SelectedValue, Integer), Date.Now.AddYears(-50), Date.MaxValue)
            End If
            oView = oCustomerOrders.DefaultView
            If oView IsNot Nothing Then
                ' Newest orders first. The returned table must have a TimeOfOrder column.
                oView.Sort = "TimeOfOrder DESC"
            End If

            Me.dgList.DataSource = oView
            Me.dgList.DataBind()
            ' The count comes from the table, which matches the view because the view only sorts
            ' and does not filter.
            Me.lblResponse.Text = oCustomerOrders.Rows.Count & " orders found"
        Catch ex As Exception
            Me.msg.ShowException(ex)
            Core.EventLog.LogEvent(ex)
        End Try
    End Sub

    Public Sub SetUserControlValues()
        If Session("AdminOrderSearchKeyword") <> Nothing Then
            Me.KeywordField.Text = CType(Session("AdminOrderSearchKeyword"), String)
        End If
        If Session("AdminOrderSearchStatus") <> Nothing Then
            Me.lstStatus.SelectByValue(CType(Session("AdminOrderSearchStatus"), String))
        End If
        If Session("AdminOrderSearchPaymentStatus") <> Nothing Then
            Me.lstPaymentStatus.SelectByValue(CType(Session("AdminOrderSearchPaymentStatus"), String))
        End If
        If Session("AdminOrderSearchStartDate") <> Nothing Then
            ' With no saved dates, the range defaults to the last 14 days up to now.
            Me.FromDateField.SelectedDate = CType(Session("AdminOrderSearchStartDate"), DateTime)
        Else
            Me.FromDateField.SelectedDate = Date.Now.AddDays(-14)
        End If
        If Session("AdminOrderSearchEndDate") <> Nothing Then
            Me.ToDateField.SelectedDate = CType(Session("AdminOrderSearchEndDate"), DateTime)
        Else
            Me.ToDateField.SelectedDate = Date.Now
        End If

        ' If no mode was saved, neither radio button is set here, so the markup's default stays.
        If Session("AdminOrderSearchDateMode") <> Nothing Then
            If Session("AdminOrderSearchDateMode") = "range" Then
                Me.rbDateRange.Checked = True
            Else
                Me.rbAnyDate.Checked = True
            End If
        End If
    End Sub

End Class
