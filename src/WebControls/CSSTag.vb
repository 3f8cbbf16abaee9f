Namespace TorriTra.WebControls

    ''' <summary>
    ''' Renders a &lt;link rel="stylesheet"&gt; to StyleSheetURL (kept in view state); renders nothing
    ''' while the URL is empty. An app-relative URL ("~/...") is resolved.
    ''' </summary>
    Public Class CSSTag
        Inherits Control

        Public Property StyleSheetURL() As String
            Get
                Return CStr(ViewState("StyleSheetURL")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("StyleSheetURL") = value
            End Set
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim url As String = StyleSheetURL
            If url.Length = 0 Then Exit Sub
            If url.StartsWith("~") Then url = ResolveUrl(url)
            writer.Write("<link rel=""stylesheet"" type=""text/css"" href=""" & HttpUtility.HtmlAttributeEncode(url) & """ />")
        End Sub

    End Class

End Namespace
