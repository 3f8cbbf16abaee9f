Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Mails a message to every member of a mailing list (people_MailingLists_Send.aspx?editID=, from
''' the lists page's Send link): sender, subject and body as text or HTML, sent through the store's
''' mail. A blank subject or body is refused; afterwards the page tells how many were sent.
''' </summary>
Partial Public Class Users_MailingLists_Send
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblListName As System.Web.UI.WebControls.Label
    Protected WithEvents FromField As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubjectField As System.Web.UI.WebControls.TextBox
    Protected WithEvents BodyField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkHtml As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnBackToList As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSend As System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' Both permissions are checked on every request. On the first request the list named by editID
    ''' is looked up, and an unknown ID returns to the lists page. The From field starts as the
    ''' store's contact email.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.CanViewUsers})
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.CanSendEmail})
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            Dim info As DataTable = ContactServices.MailingLists.GetListInfo(Request.QueryString("editID"))
            If info.Rows.Count = 0 Then Response.Redirect("people_MailingLists.aspx", True)
            ' The list name is HTML-encoded because the label writes its text into the page as
            ' markup.
            lblListName.Text = HttpUtility.HtmlEncode(CStr(info.Rows(0)("Name")))
            FromField.Text = WebAppSettings.ContactEmail
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSend.Click
        msg.Clear()
        ' Whitespace-only text counts as blank.
        If SubjectField.Text.Trim.Length = 0 Or BodyField.Text.Trim.Length = 0 Then
            msg.ShowError("Please enter a subject and a message.")
            Return
        End If
        Dim sent As Integer = 0
        ' Here editID goes through Val to an integer, while the lookup on load passed the raw
        ' text. Each member gets a separate message with only their own address in To. The subject
        ' and sender are trimmed, the body is sent as typed, and chkHtml picks HTML or plain text.
        For Each r As DataRow In ContactServices.MailingLists.GetMembers(CInt(Val(Request.QueryString("editID")))).Rows
            Dim m As New System.Web.Mail.MailMessage
            m.From = FromField.Text.Trim
            m.To = CStr(r("EmailAddress"))
            m.Subject = SubjectField.Text.Trim
            m.Body = BodyField.Text
            If chkHtml.Checked Then
                m.BodyFormat = System.Web.Mail.MailFormat.Html
            Else
                m.BodyFormat = System.Web.Mail.MailFormat.Text
            End If
            ' Only sends that MailServices.SendMail reports as successful are counted: a list of
            ' 10 members with 2 failures shows 8 message(s) sent.
            If MailServices.SendMail(m) Then sent += 1
        Next
        msg.ShowOK(sent & " message(s) sent.")
    End Sub

    Private Sub btnBackToList_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBackToList.Click
        Response.Redirect("people_MailingLists.aspx", True)
    End Sub

End Class
