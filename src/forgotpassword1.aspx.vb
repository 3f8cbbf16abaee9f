Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.Encryption

Public Class forgotpassword1
    Inherits BaseStorePage

    ''' <summary>
    ''' Set by SendPasswordReminderEmail and read in btnSend_Click right after that call returns, so
    ''' the account is saved only when the mail carrying the new password was sent.
    ''' </summary>
    Private mailSent As Boolean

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Titles and labels come from site terms, so their wording is configured per site; this
        ' setup runs only on the first request.
        If Not (Page.IsPostBack) Then

            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            CSSTag1.StyleSheetURL = Core.PersonalizationServices.GetPersonalizedStyleSheet

            ImageButton1.ImageUrl = Core.ImageHelper.GetThemedButton("Cancel.gif")
            btnSend.ImageUrl = Core.ImageHelper.GetThemedButton("ResetPassword.gif")

            Me.PageTitle = Core.Content.SiteTerms.GetTerm("ForgotPassword")
            TitleLabel.Text = Core.Content.SiteTerms.GetTerm("ForgotPassword")
            lblUsername.Text = Core.Content.SiteTerms.GetTerm("Username")

            val2Username.Text = Core.ImageHelper.GetErrorIconTag
            valUsername.Text = Core.ImageHelper.GetErrorIconTag

        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSend.Click

        ' Clearing first keeps an earlier warning or error from showing next to this attempt's
        ' result.
        msg.Clear()

        If Not (Page.IsValid) Then Return

        Dim TempUser As TorriTra.IXNOTRO.Core.Membership.UserAccount

        ' The lookup uses the entered username; when nothing matches, the warning echoes the input
        ' HTML-encoded and no password is changed.
        TempUser = Core.MembershipServices.GetUser(Me.inUsername.Text)

        If TempUser Is Nothing Then
            msg.ShowWarning("Please check your E-mail address.  No user account was found for " & System.Web.HttpUtility.HtmlEncode(inUsername.Text))
        Else

            Dim newPassword As String
            Dim enc As MD5Encryption

            ' Only the salted MD5 encoding of the new password is stored on the account object;
            ' the plain value is kept just long enough to be placed in the mail.
            newPassword = TorriTra.IXNOTRO.Core.MembershipServices.GeneratePassword(10)
            enc = New MD5Encryption
            ' At this point only the in-memory account object has changed; UpdateUser below is
            ' what persists it.
            TempUser.Password = enc.Encode(newPassword, TempUser.Salt)

            Try
                SendPasswordReminderEmail(TempUser, newPassword)
                ' If sending failed, SendPasswordReminderEmail has already shown an error and the
                ' update is skipped, leaving the stored password as it was.
                If mailSent Then
                    Core.MembershipServices.UpdateUser(TempUser)
                    msg.ShowOK("Your new password has been sent by email")
                End If

            Catch ex As BVMembershipUserException

                ' Only BVMembershipUserException is handled here; an update failure gets a fixed
                ' message, and any other status shows the exception's own message.
                Select Case ex.Status

                    Case CreateUserStatus.UpdateFailed
                        msg.ShowError("Update to user account failed.")

                    Case Else
                        msg.ShowError(ex.Message)

                End Select

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Fills the ForgotPassword policy text and the configured subject with the same placeholder
    ''' tokens, sends the mail, records the result in mailSent and shows an error when sending
    ''' fails.
    ''' </summary>
    Private Sub SendPasswordReminderEmail(ByVal thisUser As Core.Membership.UserAccount, ByVal newPassword As String)

        Dim strEmailBody As String
        Dim strMailFrom As String = TorriTra.IXNOTRO.Core.WebAppSettings.ForgotPasswordMailFrom
        Dim strImageURL As String
        Dim strMailSubject As String = TorriTra.IXNOTRO.Core.WebAppSettings.ForgotPasswordMailSubject

        strEmailBody = Core.ContentServices.Policies.GetDescriptionOnlyByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.ForgotPassword)

        strEmailBody = strEmailBody.Replace("[[username]]", thisUser.UserName)
        strEmailBody = strEmailBody.Replace("[[newpassword]]", newPassword)
        strEmailBody = strEmailBody.Replace("[[firstname]]", thisUser.FirstName)
        strEmailBody = strEmailBody.Replace("[[lastname]]", thisUser.LastName)
        ' SiteStandardRoot is concatenated as is with no separator added, so for a root ending in
        ' a slash the login link is that root followed by login.aspx.
        strEmailBody = strEmailBody.Replace("[[loginpage]]", TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot & "login.aspx")
        strEmailBody = strEmailBody.Replace("[[homepage]]", TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot)
        ' The timestamp is the server's local time in its default string form.
        strEmailBody = strEmailBody.Replace("[[timestamp]]", CStr(Now))
        strImageURL = TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot & Core.ImageHelper.GetLogoImageURL
        ' The logo URL is made absolute by prefixing the site root, so the image can load when the
        ' mail is read outside the site.
        strEmailBody = strEmailBody.Replace("[[logo]]", strImageURL)

        strMailSubject = strMailSubject.Replace("[[username]]", thisUser.UserName)
        strMailSubject = strMailSubject.Replace("[[newpassword]]", newPassword)
        strMailSubject = strMailSubject.Replace("[[firstname]]", thisUser.FirstName)
        strMailSubject = strMailSubject.Replace("[[lastname]]", thisUser.LastName)
        strMailSubject = strMailSubject.Replace("[[loginpage]]", TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot & "login.aspx")
        strMailSubject = strMailSubject.Replace("[[homepage]]", TorriTra.IXNOTRO.Core.WebAppSettings.SiteStandardRoot)
        strMailSubject = strMailSubject.Replace("[[timestamp]]", CStr(Now))

        Dim mailMessage As New System.Web.Mail.MailMessage
        Dim rslt As Boolean

        ' The username doubles as the recipient address.
        mailMessage.To = thisUser.UserName
        mailMessage.From = strMailFrom
        mailMessage.Subject = strMailSubject
        mailMessage.Body = strEmailBody

        If TorriTra.IXNOTRO.Core.WebAppSettings.ForgotPasswordMailInHtml = True Then
            mailMessage.BodyFormat = Web.Mail.MailFormat.Html
        Else
            mailMessage.BodyFormat = Web.Mail.MailFormat.Text
            ' In plain-text mode only the exact token "<br>" becomes a carriage return, so
            ' "Hi<br>there" turns into "Hi", a carriage return, then "there"; any other tag stays
            ' as written.
            mailMessage.Body = mailMessage.Body.Replace("<br>", Chr(13))
        End If

        rslt = Core.MailServices.SendMail(mailMessage)
        mailSent = rslt
        If rslt = False Then
            msg.ShowError("Error while sending mail!")
        End If

        mailMessage = Nothing

    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' Passing True ends the current response after the redirect, so nothing after it runs.
        Response.Redirect("login.aspx", True)
    End Sub

End Class
