Imports System.Drawing
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The sales report's graph (reports_sales_graph.aspx?DateCode=MMYYYY): a PNG image with a bar
''' for each day of the month, as high as that day's order total in the sales report.
''' </summary>
Partial Public Class reports_sales_graph
    Inherits BaseAdminPage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceAdmin}))
        SOLNOROStore.CheckThisPage((New Security.RolePermission() {Security.RolePermission.CommerceReports}))
        Dim code As String = Request.QueryString("DateCode") & ""
        ' The first two characters are the month and the rest is the year. Val gives 0 for text
        ' that is not numeric, so such a code fails the check below.
        Dim month As Integer = CInt(Val(Left(code, 2)))
        Dim year As Integer = CInt(Val(Mid(code, 3)))
        ' A code of the wrong length, a month outside 1 to 12, or a year below 1 all fall back to
        ' the current month.
        If code.Length <> 6 Or month < 1 Or month > 12 Or year < 1 Then
            month = Date.Today.Month
            year = Date.Today.Year
        End If
        Dim days As Integer = Date.DaysInMonth(year, month)
        ' The array has days + 1 slots so that it can be indexed by day of month from 1 up. Slot 0
        ' stays unused.
        Dim totals(days) As Decimal
        Dim dt As DataTable = OrderServices.OrderHistory.GetMonthlyOrders(CStr(month), CStr(year))
        ' The last row holds the month's totals and has no day.
        For i As Integer = 0 To dt.Rows.Count - 2
            ' Each row's Day picks its slot. A day with no row stays at 0, and when two rows share
            ' a day, the later one wins.
            totals(CDate(dt.Rows(i)("Day")).Day) = CDec(dt.Rows(i)("OrderTotal"))
        Next
        ' top is the largest daily total and sets the scale. With no sales it stays 0, and the
        ' check below then draws no bars and avoids dividing by zero.
        Dim top As Decimal = 0D
        For Each t As Decimal In totals
            If t > top Then top = t
        Next

        Const W As Integer = 500, H As Integer = 250, Margin As Integer = 30
        Using bmp As New Bitmap(W, H), g As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 7)
            g.Clear(Color.White)
            ' The x axis runs along y = 220, from x = 30 to x = 490. The y axis runs along x = 30,
            ' from y = 10 to y = 220.
            g.DrawLine(Pens.Black, Margin, H - Margin, W - 10, H - Margin)
            g.DrawLine(Pens.Black, Margin, 10, Margin, H - Margin)
            g.DrawString(String.Format("{0:c}", top), f, Brushes.Black, 0, 0)
            ' For example, a 30-day month gives (500 - 30 - 10) / 30, which is about 15.3 pixels
            ' for each day.
            Dim slot As Single = CSng(W - Margin - 10) / days
            For d As Integer = 1 To days
                Dim x As Single = Margin + (d - 1) * slot
                If top > 0 And totals(d) > 0 Then
                    ' The tallest bar is 250 - 30 - 20 = 200 pixels, so a day with half of top's
                    ' total gets 100 pixels. Each bar is inset by one pixel on both sides.
                    Dim barHeight As Single = CSng(totals(d) / top) * (H - Margin - 20)
                    g.FillRectangle(Brushes.SteelBlue, x + 1, H - Margin - barHeight, slot - 2, barHeight)
                End If
                ' Only day 1 and the multiples of 5 get a label, which keeps the small labels from
                ' overlapping.
                If d = 1 Or d Mod 5 = 0 Then g.DrawString(CStr(d), f, Brushes.Black, x, H - Margin + 4)
            Next
            ' The buffered output is cleared so that only the PNG bytes are sent. The image is
            ' encoded into a MemoryStream first because PNG encoding needs a seekable stream.
            Response.Clear()
            Response.ContentType = "image/png"
            Using ms As New IO.MemoryStream
                bmp.Save(ms, Imaging.ImageFormat.Png)
                ms.WriteTo(Response.OutputStream)
            End Using
            ' Ending the response here stops the page markup from following the image bytes.
            Response.End()
        End Using
    End Sub

End Class
