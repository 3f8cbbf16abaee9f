' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' A HyperLink to NavigateUrl ("~/" resolved) that opens the page in a pop-up window; without
    ''' script the link opens normally.
    ''' </summary>
    Public Class RemoteWindow
        Inherits HyperLink

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "window.open(this.href,'" & ClientID & "','width=500,height=400,resizable=yes,scrollbars=yes');return false;")
        End Sub

    End Class

End Namespace
