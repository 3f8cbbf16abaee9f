' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' A HyperLink to NavigateUrl ("~/" resolved) that opens the page in a pop-up window with
    ''' WindowFeatures (window.open's feature list); without script the link opens normally.
    ''' </summary>
    Public Class RemoteWindow
        Inherits HyperLink

        Public Property WindowFeatures() As String
            Get
                If ViewState("WindowFeatures") Is Nothing Then Return "width=500,height=400,resizable=yes,scrollbars=yes"
                Return CStr(ViewState("WindowFeatures"))
            End Get
            Set(ByVal value As String)
                ViewState("WindowFeatures") = value
            End Set
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "window.open(this.href,'" & ClientID & "'," & System.Web.HttpUtility.JavaScriptStringEncode(WindowFeatures, True) & ");return false;")
        End Sub

    End Class

End Namespace
