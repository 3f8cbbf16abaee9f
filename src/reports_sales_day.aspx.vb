Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders

''' <summary>
''' The placed orders of one day (reports_sales_day.aspx?Date=, a day of the sales report), less
''' cancelled and voided ones as the sales report counts them, each linked to its order details,
''' with the day's totals in the footer.
''' </summary>
Partial Public Class reports_sales_day
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblDate As Label
    Protected WithEvents lblResponse As Label
    Protected WithEvents dgList As DataGrid

    ''' <summary>
    ''' Totals(i) is the running sum of the column named Sums(i), so Totals(4) is the day's
    ''' GrandTotal.
    ''' </summary>
    Private ReadOnly Sums() As String = {"SubTotal", "ShippingTotal", "HandlingFee", "TaxTotal", "GrandTotal"}
    Private Totals(4) As Decimal
    ''' <summary>
    ''' These sums are filled in Page_Load before DataBind, so they are complete when the footer is
    ''' bound.
    ''' </summary>
    Private TotalCount As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceAdmin}))
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceReports}))
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            Dim day As Date
            ' A missing or unreadable Date redirects to sales.aspx, and the True argument ends the
            ' response there.
            If Not Date.TryParse(Request.QueryString("Date") & "", day) Then Response.Redirect("sales.aspx", True)
            lblDate.Text = day.ToLongDateString()
            Try
                Dim dt As DataTable = OrderServices.OrderHistory.FindOrdersForDay(day)
                For Each r As DataRow In dt.Rows
                    ' Delete only marks the row, so the loop keeps running over the same rows.
                    ' AcceptChanges below then drops the marked rows before binding.
                    If CInt(r("StatusCode")) = OrderStatusCode.Cancelled Or CInt(r("StatusCode")) = OrderStatusCode.Voided Then
                        r.Delete()
                    Else
                        TotalCount += 1
                        For i As Integer = 0 To Sums.Length - 1
                            ' CDec throws on a DBNull amount, and the Catch below reports that.
                            Totals(i) += CDec(r(Sums(i)))
                        Next
                    End If
                Next
                dt.AcceptChanges()
                ' For example, three orders with grand totals of 50 each read "3 Orders Totaling
                ' 150" in bold, with 150 shown in the current culture's currency format.
                lblResponse.Text = "<b>" & TotalCount & "</b> Orders Totaling <b>" & String.Format("{0:c}", Totals(4)) & "</b>"
                dgList.DataSource = dt
                dgList.DataBind()
            Catch ex As Exception
                ' A failure is both shown on the page and logged, and the grid is then left
                ' unbound.
                msg.ShowException(ex)
                EventLog.LogEvent(ex)
            End Try
        End If
    End Sub

    Private Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgList.ItemDataBound
        ' Cells 2 to 6 hold the amounts in the order of Sums.
        If e.Item.ItemType = ListItemType.Footer Then
            For i As Integer = 0 To Sums.Length - 1
                ' The footer is bound after every item row, and by then it holds the sums worked
                ' out in Page_Load.
                e.Item.Cells(i + 2).Text = String.Format("{0:C}", Totals(i))
            Next
        End If
    End Sub

End Class
