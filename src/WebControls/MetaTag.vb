Namespace TorriTra.WebControls

    ''' <summary>
    ''' Renders one &lt;meta name="..." content="..."&gt; tag. Name is set in markup, Content by the
    ''' page (usually on first load only, so both are kept in view state).
    ''' </summary>
    Public Class MetaTag
        Inherits Control

        Public Property Name() As String
            Get
                Return CStr(ViewState("Name")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("Name") = value
            End Set
        End Property

        Public Property Content() As String
            Get
                Return CStr(ViewState("Content")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("Content") = value
            End Set
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<meta name=""" & HttpUtility.HtmlAttributeEncode(Name) & """ content=""" & HttpUtility.HtmlAttributeEncode(Content) & """ />")
        End Sub

    End Class

End Namespace
