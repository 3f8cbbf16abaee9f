Namespace TorriTra.WebControls

    ''' <summary>
    ''' The text box every page uses (web.config maps asp:TextBox to it, and pages that make a
    ''' multi-line box in code make one of these). Mono indents a multi-line box's text with the
    ''' tabs of the markup around it, and those tabs would come back in the posted value and be
    ''' saved; this box renders with no indent.
    ''' </summary>
    Public Class UnindentedTextBox
        Inherits System.Web.UI.WebControls.TextBox

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim indent As Integer = writer.Indent
            writer.Indent = 0
            MyBase.Render(writer)
            writer.Indent = indent
        End Sub

    End Class

End Namespace
