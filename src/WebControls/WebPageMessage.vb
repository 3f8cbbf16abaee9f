Namespace TorriTra.WebControls

    ''' <summary>
    ''' A message box that pages fill. Message is HTML and is shown as given, in a div whose CSS
    ''' classes are "WebPageMessage" and one for the mode (SuccessMessage, ErrorMessage,
    ''' WarningMessage, InformationMessage, QuestionMessage). Nothing renders while Message is
    ''' empty. Message and mode stay in view state across postbacks until Clear or another Show
    ''' replaces them, which is why pages call Clear before an action.
    ''' </summary>
    Public Class WebPageMessage
        Inherits WebControl

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        ''' <summary>The HTML shown; callers may append to it after a Show call.</summary>
        Public Property Message() As String
            Get
                Return CStr(ViewState("Message")) & ""
            End Get
            Set(ByVal value As String)
                ViewState("Message") = value
            End Set
        End Property

        Public Property MessageMode() As WebPageMessageMode
            Get
                If ViewState("MessageMode") Is Nothing Then Return WebPageMessageMode.Information
                Return CType(ViewState("MessageMode"), WebPageMessageMode)
            End Get
            Set(ByVal value As WebPageMessageMode)
                ViewState("MessageMode") = value
            End Set
        End Property

        Private Sub Show(ByVal mode As WebPageMessageMode, ByVal text As String)
            MessageMode = mode
            Message = text
        End Sub

        Public Sub ShowOK(ByVal text As String)
            Show(WebPageMessageMode.Success, text)
        End Sub

        Public Sub ShowError(ByVal text As String)
            Show(WebPageMessageMode.Failure, text)
        End Sub

        Public Sub ShowWarning(ByVal text As String)
            Show(WebPageMessageMode.Warning, text)
        End Sub

        Public Sub ShowInformation(ByVal text As String)
            Show(WebPageMessageMode.Information, text)
        End Sub

        Public Sub ShowQuestion(ByVal text As String)
            Show(WebPageMessageMode.Question, text)
        End Sub

        ''' <summary>Shows the exception's message (HTML-encoded) as a failure.</summary>
        Public Sub ShowException(ByVal ex As Exception)
            Show(WebPageMessageMode.Failure, HttpUtility.HtmlEncode(ex.Message))
        End Sub

        ''' <summary>Empties the box, so nothing renders.</summary>
        Public Sub Clear()
            Show(WebPageMessageMode.Information, "")
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If Message.Length > 0 Then MyBase.Render(writer)
        End Sub

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            Dim modeClass As String
            Select Case MessageMode
                Case WebPageMessageMode.Success : modeClass = "SuccessMessage"
                Case WebPageMessageMode.Failure : modeClass = "ErrorMessage"
                Case Else : modeClass = MessageMode.ToString() & "Message"
            End Select
            writer.AddAttribute(HtmlTextWriterAttribute.Class, ("WebPageMessage " & modeClass & " " & CssClass).Trim())
            If ID IsNot Nothing Then writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.Write(Message)
        End Sub

    End Class

End Namespace
