Imports System.Text.RegularExpressions

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' An email box and a button that puts the address on the mailing list ListID, with a message
    ''' saying how it went.
    ''' </summary>
    Public Class MailingListSignupForm
        Inherits CompositeControl

        ''' <summary>
        ''' The email box, created in CreateChildControls and read in Signup_Click. Its ID "Email"
        ''' must stay the same on every request so the posted text is loaded back into the rebuilt
        ''' box before the click runs.
        ''' </summary>
        Private _Email As TextBox
        Private _Message As Label

        ''' <summary>The mailing list joined; set it on every request, before the click is handled.</summary>
        Public Property ListID As Integer

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub CreateChildControls()
            Controls.Clear()
            CssClass = "MailingListSignupForm"
            Controls.Add(New LiteralControl("<span class=""MailingListTitle"">Join our mailing list</span><br>"))
            _Email = New TextBox
            _Email.ID = "Email"
            _Email.Columns = 15
            Controls.Add(_Email)
            Dim signup As New ImageButton
            signup.ID = "Signup"
            signup.ImageUrl = ImageHelper.GetThemedButton("Submit.gif")
            signup.AlternateText = "Sign Up"
            AddHandler signup.Click, AddressOf Signup_Click
            Controls.Add(signup)
            Controls.Add(New LiteralControl("<br>"))
            _Message = New Label
            _Message.ID = "Message"
            ' With view state off, the message shows only on the response to the click that set
            ' it. The next postback renders it empty again.
            _Message.EnableViewState = False
            Controls.Add(_Message)
        End Sub

        Private Sub Signup_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs)
            Dim email As String = _Email.Text.Trim
            If Not Regex.IsMatch(email, "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then
                _Message.Text = "Please enter a valid email address."
            ElseIf ContactServices.MailingLists.AddMember(ListID, email) Then
                ' Label.Text is rendered without encoding, so the typed address is HTML-encoded
                ' before it is echoed back.
                _Message.Text = HttpUtility.HtmlEncode(email) & " has been added to our mailing list. Thank you!"
                _Email.Text = ""
            Else
                _Message.Text = "This mailing list is not available."
            End If
        End Sub

    End Class

End Namespace
