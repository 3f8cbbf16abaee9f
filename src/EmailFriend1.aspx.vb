Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core.Content


Public Class EmailFriend1

    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load
        ' Setup runs only on the first request; on postbacks these controls are not reassigned, so
        ' addresses and message the user has typed are not overwritten.
        If Not (Page.IsPostBack) Then

            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            CSSTag1.StyleSheetURL = Core.PersonalizationServices.GetPersonalizedStyleSheet

            Me.PageTitle = "Email Page"


            btnSend.ImageUrl = Core.ImageHelper.GetThemedButton("Submit.gif")


            ' The message box is prefilled from the "page" request value, and that text becomes
            ' the mail body unless the user edits it.
            Me.inMessage.Text = Request.Params("page")
            ' Signed-in users get their account email as the sender address; anonymous users must
            ' type one.
            If Core.SOLNOROStore.IsUserAuthenticated Then
                FromEmailField.Text = Core.SOLNOROStore.GetCurrentUser.Email
            End If

            pnlMain.Visible = True
            pnlRegister.Visible = False

            ' Each validator shows the themed error icon in place of text when its check fails.
            valEmail.Text = Core.ImageHelper.GetErrorIconTag
            valEmail2.Text = Core.ImageHelper.GetErrorIconTag
            Me.Requiredfieldvalidator1.Text = Core.ImageHelper.GetErrorIconTag
            Me.Regularexpressionvalidator1.Text = Core.ImageHelper.GetErrorIconTag

        End If
    End Sub

    Public Sub btnSend_OnClick(ByVal Sender As Object, ByVal E As System.Web.UI.ImageClickEventArgs)

        ' Both labels are cleared first so a result from an earlier click never lingers beside the
        ' outcome of this one.
        lblErrorMessage.Text = ""
        lblResults.Text = ""

        If Not (Page.IsValid) Then Return

        Dim sTo As String = inEmail.Text
        Dim sFrom As String = Me.FromEmailField.Text
        Dim mailTo As New System.Web.Mail.MailMessage
        ' The addresses pass through HTML encoding before they are set on the message, so they
        ' reach the mail in that encoded form.
        mailTo.To = System.Web.HttpUtility.HtmlEncode(sTo)
        mailTo.From = System.Web.HttpUtility.HtmlEncode(sFrom)
        mailTo.BodyFormat = Web.Mail.MailFormat.Html

        mailTo.Body = "<html><body style=""background:white;"">"

        mailTo.Body &= Environment.NewLine & "<br>"
        mailTo.Body &= "A friend has sent you a link to a page at " & TorriTra.IXNOTRO.Core.WebAppSettings.SiteName & ":"
        mailTo.Body &= Environment.NewLine & " <br>"
        mailTo.Body &= Environment.NewLine & " <br>"
        mailTo.Body &= Environment.NewLine & " <br>"
        ' The message text is HTML-encoded so characters such as < and & appear literally in the
        ' HTML body instead of being read as markup.
        mailTo.Body &= System.Web.HttpUtility.HtmlEncode(Me.inMessage.Text)
        mailTo.Body &= Environment.NewLine & " <br>"
        mailTo.Body &= Environment.NewLine & " <br>"
        mailTo.Body &= "</body></html>"

        mailTo.Subject = "Link From " & System.Web.HttpUtility.HtmlEncode(Me.FromEmailField.Text)
        Dim success As Boolean


        ' SendMail reports the outcome as a Boolean, and exactly one of the two labels is filled
        ' to show it.
        success = Core.MailServices.SendMail(mailTo)
        If success = False Then
            lblErrorMessage.Text = "Error while sending mail!"
        Else
            lblResults.Text = "Message Sent!"
        End If
        mailTo = Nothing

    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSend.Click

    End Sub

End Class
