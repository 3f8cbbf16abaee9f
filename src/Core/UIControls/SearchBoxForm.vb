Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' A keyword box and a Go button; a click sends the shopper to search.aspx with the keyword.
    ''' </summary>
    Public Class SearchBoxForm
        Inherits CompositeControl

        ''' <summary>
        ''' Kept as a field so Go_Click can read the posted text. Its ID "Keyword" must match on
        ''' every request for that text to reach the rebuilt box.
        ''' </summary>
        Private _Keyword As TextBox

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            CssClass = "SearchBoxForm"
            Dim title As New Label
            title.CssClass = "SearchBoxTitle"
            title.Text = Content.SiteTerms.GetTerm("Search")
            Controls.Add(title)
            Controls.Add(New LiteralControl("<br>"))
            _Keyword = New TextBox
            _Keyword.ID = "Keyword"
            _Keyword.Columns = 10
            ' Prefills the box from the Keyword parameter that Go_Click puts on search.aspx, so
            ' the results page shows the terms searched. This is skipped when there is no request
            ' context.
            If Context IsNot Nothing AndAlso Context.Request.QueryString("Keyword") IsNot Nothing Then _Keyword.Text = Context.Request.QueryString("Keyword")
            Controls.Add(_Keyword)
            Dim go As New ImageButton
            go.ID = "Go"
            go.ImageUrl = ImageHelper.GetThemedButton("Go.gif")
            go.AlternateText = "Go"
            AddHandler go.Click, AddressOf Go_Click
            Controls.Add(go)
        End Sub

        Private Sub Go_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)
            ' The keyword is trimmed and URL-encoded, so "red shoes " becomes Keyword=red+shoes.
            ' An empty box still redirects, with an empty keyword. Redirect ends the current
            ' response.
            Page.Response.Redirect(WebAppSettings.SiteStandardRoot & "search.aspx?Keyword=" & HttpUtility.UrlEncode(_Keyword.Text.Trim))
        End Sub

    End Class

End Namespace
