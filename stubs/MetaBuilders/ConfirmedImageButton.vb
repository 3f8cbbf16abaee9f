' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' An ImageButton that first asks the browser's confirm box with Message; Cancel stops the
    ''' postback. With an empty Message it is a plain ImageButton.
    ''' </summary>
    Public Class ConfirmedImageButton
        Inherits ImageButton

        Public Property Message() As String
            Get
                Return CStr(ViewState("Message")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("Message") = value
            End Set
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            If Message.Length > 0 Then
                writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "if(!confirm(" & System.Web.HttpUtility.JavaScriptStringEncode(Message, True) & "))return false;")
            End If
            MyBase.AddAttributesToRender(writer)
        End Sub

    End Class

End Namespace
