' Builds an admin report that shows, for each affiliate, one month's orders, referral count,
' conversion rate and commission. Page_Load checks permissions, then on the first request fills
' the affiliate list and the month and year pickers. The Show, Last and Next buttons all end in
' GenerateReport, which binds dgMain. Each row is then filled in dgMain_ItemDataBound, which reads
' the month and year lists at bind time, so those lists must already hold a selection before
' binding happens.
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.OrderServices

Partial Class reports_affiliates
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission check runs on every request, postbacks included, before any list is
        ' filled or any report data is loaded.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ShowReports, Security.RolePermission.ShowCustomers)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Filling runs only on the first request, because rebinding on a postback would reset the
        ' affiliate, month and year the user had chosen.
        If Not Page.IsPostBack Then
            FillAffiliates()
            SetUserControlValues()
        End If
    End Sub

    ''' <summary>
    ''' Today's date sets the default month and year and is also the centre of the year range.
    ''' </summary>
    Sub SetUserControlValues()
        Dim d As DateTime = DateTime.Today
        FillMonths()
        FillYears(d.Year)
        ' Selection must come after filling, since the value has to exist among the list items.
        lstMonth.SelectByValue(d.Month)
        lstYear.SelectByValue(d.Year)
    End Sub

    ''' <summary>
    ''' Item values are the numbers 1 to 12, while the text is the month name in the current
    ''' culture, so date code reads the value and never the text.
    ''' </summary>
    Sub FillMonths()
        lstMonth.Items.Clear()
        For i As Integer = 1 To 12
            Dim li As New ListItem()
            li.Value = i
            li.Text = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName(i)
            lstMonth.Items.Add(li)
            li = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Adds 21 years centred on iStart, so a start of 2000 gives 1990 through 2010. Unlike
    ''' FillMonths it does not clear the list first, so it is called only from the first-request
    ''' setup.
    ''' </summary>
    Public Sub FillYears(ByVal iStart As Integer)
        With lstYear
            For i As Integer = iStart - 10 To iStart + 10
                Dim li As New ListItem
                li.Value = i
                li.Text = i.ToString
                lstYear.Items.Add(li)
                li = Nothing
            Next
        End With
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnShow.Click
        GenerateReport()
    End Sub

    Sub FillAffiliates()
        With lstAffiliates
            .DataSource = ContactServices.Affiliates.ToDataTable
            .DataTextField = "DisplayName"
            .DataValueField = "id"
            .DataBind()
        End With
        ' The "All" entry with value 0 is inserted after DataBind, because binding replaces the
        ' list's items and would drop it if it were added earlier.
        lstAffiliates.Items.Insert(0, New ListItem("-- All Affiliates --", 0))
    End Sub

    Private Sub GenerateReport()
        lblFirst.Visible = False
        ' Value 0 means every affiliate. Otherwise a one-column table holding only the chosen id
        ' is enough, because each row's handler uses just the row key and looks up everything else
        ' itself.
        If CDbl(lstAffiliates.SelectedValue) = 0 Then
            Me.dgMain.DataSource = ContactServices.Affiliates.ToDataTable
        Else
            Dim dt As New DataTable
            dt.Columns.Add("id", Type.GetType("System.Int32"))
            Dim dr As DataRow = dt.NewRow
            dr("id") = lstAffiliates.SelectedValue
            dt.Rows.Add(dr)
            Me.dgMain.DataSource = dt
        End If
        Me.dgMain.DataBind()
    End Sub

    ''' <summary>
    ''' Sends the user to the order detail page for the key of the clicked row in whichever grid
    ''' raised the command.
    ''' </summary>
    Private Sub dgList_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs)
        Dim id As Integer = CInt(CType(sender, DataGrid).DataKeys(e.Item.ItemIndex))
        Response.Redirect("orders_details.aspx?id=" & id)
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnLast.Click
        ' January wraps to December of the previous year, so month 1 of year Y becomes month 12 of
        ' Y-1. Any other month simply steps back by one.
        If CDbl(lstMonth.SelectedItem.Value) = 1 Then
            lstMonth.SelectByValue(12)
            Dim y As Integer = Convert.ToInt32(lstYear.SelectedItem.Value)
            y -= 1
            lstYear.SelectByValue(y)
        Else
            Dim m = Convert.ToInt32(lstMonth.SelectedItem.Value)
            m -= 1
            lstMonth.SelectByValue(CStr(m))
        End If
        ' The report is rebuilt so the grid shows the newly selected month.
        GenerateReport()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNext.Click
        ' December wraps to January of the next year. Any other month steps forward by one.
        If CDbl(lstMonth.SelectedItem.Value) = 12 Then
            lstMonth.SelectByValue(1)
            Dim y As Integer = Convert.ToInt32(lstYear.SelectedItem.Value)
            y += 1
            lstYear.SelectByValue(y)
        Else
            Dim m = Convert.ToInt32(lstMonth.SelectedItem.Value)
            m += 1
            lstMonth.SelectByValue(CStr(m))
        End If
        GenerateReport()
    End Sub

    Private Sub dgMain_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgMain.ItemDataBound
        ' Only data rows are filled, so header and footer rows are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim affiliateID As Integer = CInt(Me.dgMain.DataKeys(e.Item.ItemIndex))
            Dim d As DataGrid = CType(e.Item.FindControl("dgDetails"), DataGrid)
            ' Builds the first day of the month from the two lists; month 3 and year Y give 3/01/Y, and
            ' the end date below becomes 3/31/Y, so the whole month is covered inclusively.
            Dim startDate As DateTime = New DateTime(CInt(lstYear.SelectedItem.Value), CInt(lstMonth.SelectedItem.Value), 1)
            Dim endDate As DateTime = startDate.AddMonths(1).AddDays(-1)
            Dim dt As DataTable
            dt = GetAffiliateOrders(affiliateID, startDate, endDate)
            Dim totalSales As Double = 0
            Dim referralCount As Integer = 0
            Dim orderCount As Integer = 0
            Dim totalCommission As Double = 0
            Dim commissionType As String = ""
            Dim conversion As Double = 0
            ' Sales are the sum of each order's subtotal, and the order count is the number of
            ' returned rows.
            For i As Integer = 0 To dt.Rows.Count - 1
                totalSales += dt.Rows(i).Item("subtotal")
            Next
            orderCount = dt.Rows.Count
            Dim objAffiliate As Affiliate = ContactServices.Affiliates.GetAffiliate(affiliateID)
            ' If the affiliate is not found, the commission stays 0, its type text stays empty and
            ' the name label is left as it was.
            If Not objAffiliate Is Nothing Then
                ' A per-order commission multiplies the amount by the order count, so 2.50 for
                ' each of 4 orders gives 10.00. Otherwise the amount is a percentage of sales, so
                ' 5 on sales of 200 gives 10.00.
                If objAffiliate.CommissionType = AffiliateCommissionType.AmountPerOrder Then
                    totalCommission = System.Math.Round((CType(objAffiliate.CommissionAmount, Double) * CType(orderCount, Double)), 2)
                    commissionType = String.Format("{0:c}", objAffiliate.CommissionAmount) & " per"
                Else
                    totalCommission = System.Math.Round((((CType(objAffiliate.CommissionAmount, Double)) / 100) * CType(totalSales, Double)), 2)
                    commissionType = String.Format("{0:p}", CType(objAffiliate.CommissionAmount, Double) / 100)
                End If
                Dim lblAffiliate As Label = CType(e.Item.FindControl("affiliateName"), Label)
                If Not lblAffiliate Is Nothing Then lblAffiliate.Text = objAffiliate.DisplayName
            End If
            objAffiliate = Nothing
            ' The nested grid is bound to the orders table before dt is reused for the referral
            ' lookup.
            If Not d Is Nothing Then
                d.DataSource = dt
                d.DataBind()
            End If
            dt = ContactServices.Affiliates.GetReferrals(affiliateID, startDate, endDate)
            If Not dt Is Nothing Then referralCount = dt.Rows.Count
            dt = Nothing
            ' Conversion is orders divided by referrals, so 3 orders from 12 referrals shows as
            ' 25%. With no referrals it stays 0 and avoids a division by zero.
            If referralCount > 0 Then conversion = CType(orderCount, Double) / CType(referralCount, Double)
            Dim ref As Label = CType(e.Item.FindControl("referrals"), Label)
            If Not ref Is Nothing Then ref.Text = referralCount
            Dim sales As Label = CType(e.Item.FindControl("sales"), Label)
            If Not sales Is Nothing Then sales.Text = orderCount
            Dim convert As Label = CType(e.Item.FindControl("conversion"), Label)
            If Not convert Is Nothing Then convert.Text = String.Format("{0:p}", conversion)
            Dim commission As Label = CType(e.Item.FindControl("commission"), Label)
            If Not commission Is Nothing Then commission.Text = commissionType & " = " & String.Format("{0:c}", totalCommission)
            Dim openDiv As Literal = CType(e.Item.FindControl("openDiv"), Literal)
            Dim closeDiv As Literal = CType(e.Item.FindControl("closeDiv"), Literal)
            ' These two literals wrap the nested details in a hidden div whose id is "aff" plus
            ' the affiliate id. The link calls toggle with that id only for IE and Netscape, and
            ' every other browser gets a link that does nothing.
            If Not openDiv Is Nothing And Not closeDiv Is Nothing Then
                openDiv.Text = "<a href="""
                Dim browser As String = Request.Browser.Browser
                If browser.StartsWith("IE") Then
                    openDiv.Text &= "javascript:toggle('aff" & affiliateID & "');"
                ElseIf browser.StartsWith("Netscape") Then
                    openDiv.Text &= "javascript:toggle('aff" & affiliateID & "');"
                Else
                    openDiv.Text &= "javascript:void(0);"
                End If
                openDiv.Text &= """><img id=""aff" & affiliateID & "Carrot"" name=""aff" & affiliateID & "Carrot"" src=""../images/CarrotClosed.gif"" border=""0"" alt=""Toggle"">Details</a>" & _
                               "<div style=""display:none"" id=""aff" & affiliateID & """ class=""hidden"">"
                closeDiv.Text = "</div>"
            End If
        End If
    End Sub

    Private Function GetAffiliateOrders(ByVal affiliateID As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataTable
        ' The dates are passed as short-date strings formatted in the current culture.
        Dim result As DataTable = OrderHistory.FindOrdersByAffiliate(affiliateID, 0, startDate.ToShortDateString, endDate.ToShortDateString)
        Return result
    End Function

End Class
