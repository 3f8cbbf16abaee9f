Namespace TorriTra.WebControls

    ''' <summary>
    ''' A date picker made of three drop-down lists (month, day, year). SelectedDate is a date at
    ''' midnight; it is kept in view state and read back from the posted lists on every postback,
    ''' so the control also works when it is created in code on each request. The year list runs
    ''' from the start to the end year given to SetYearRange (this year +/- 10 until then), and
    ''' always holds the selected year. CssClass goes on the wrapping span and on each list.
    ''' </summary>
    Public Class DropdownDate
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Span)
        End Sub

        Public Property SelectedDate() As Date
            Get
                If ViewState("SelectedDate") Is Nothing Then Return Date.Today
                Return CDate(ViewState("SelectedDate"))
            End Get
            Set(ByVal value As Date)
                ViewState("SelectedDate") = value.Date
            End Set
        End Property

        Private ReadOnly Property StartYear() As Integer
            Get
                If ViewState("StartYear") Is Nothing Then Return Date.Today.Year - 10
                Return CInt(ViewState("StartYear"))
            End Get
        End Property

        Private ReadOnly Property EndYear() As Integer
            Get
                If ViewState("EndYear") Is Nothing Then Return Date.Today.Year + 10
                Return CInt(ViewState("EndYear"))
            End Get
        End Property

        ''' <summary>Sets the first and last year the year list offers.</summary>
        Public Sub SetYearRange(ByVal startYear As Integer, ByVal endYear As Integer)
            ViewState("StartYear") = startYear
            ViewState("EndYear") = endYear
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim m, d, y As Integer
            If Integer.TryParse(postCollection(UniqueID & "_Month"), m) AndAlso Integer.TryParse(postCollection(UniqueID & "_Day"), d) _
              AndAlso Integer.TryParse(postCollection(UniqueID & "_Year"), y) AndAlso m >= 1 AndAlso m <= 12 AndAlso y >= 1 AndAlso y <= 9999 Then
                ' A day past the month's end (e.g. 31 February) becomes the month's last day.
                Dim picked As New Date(y, m, Math.Max(1, Math.Min(d, Date.DaysInMonth(y, m))))
                Dim changed As Boolean = (picked <> SelectedDate)
                SelectedDate = picked
                Return changed
            End If
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim sel As Date = SelectedDate
            Dim months(11) As String
            For i As Integer = 1 To 12
                months(i - 1) = MonthName(i, True)
            Next
            RenderList(writer, "Month", 1, 12, sel.Month, months)
            RenderList(writer, "Day", 1, 31, sel.Day, Nothing)
            RenderList(writer, "Year", Math.Min(StartYear, sel.Year), Math.Max(EndYear, sel.Year), sel.Year, Nothing)
        End Sub

        Private Sub RenderList(ByVal writer As HtmlTextWriter, ByVal part As String, ByVal first As Integer, ByVal last As Integer, ByVal selected As Integer, ByVal texts() As String)
            Dim html As New System.Text.StringBuilder()
            html.Append("<select name=""" & UniqueID & "_" & part & """ id=""" & ClientID & "_" & part & """")
            If CssClass.Length > 0 Then html.Append(" class=""" & HttpUtility.HtmlAttributeEncode(CssClass) & """")
            If Not Enabled Then html.Append(" disabled=""disabled""")
            html.Append(">")
            For i As Integer = first To last
                html.Append("<option value=""" & i & """" & If(i = selected, " selected=""selected""", "") & ">" & If(texts Is Nothing, i.ToString(), texts(i - first)) & "</option>")
            Next
            writer.Write(html.Append("</select>").ToString())
        End Sub

    End Class

End Namespace
