Imports TorriTra.IXNOTRO
Imports System.Web.UI.WebControls

Partial Class login1
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'Required by the Web Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
        IsLoginPage = True
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            ' Comparing a String with Nothing through <> treats Nothing as an empty string, so
            ' this branch runs only when ReturnURL is present and non-empty. The value is kept in
            ' ViewState so that RedirectOnComplete can still read it on the postback raised by the
            ' login button.
            If Request.Params("ReturnURL") <> Nothing Then
                ViewState("ReturnURL") = Request.Params("ReturnURL")
            End If
            ' Values named username and password in the request prefill the login fields, but only
            ' on the first load, so user edits made before a postback are not overwritten.
            If Not Request.Params("username") Is Nothing Then inUsername.Text = Request.Params("username")
            If Not Request.Params("password") Is Nothing Then inPassword.Text = Request.Params("password")
        End If
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) _
            Handles btnLogin.Click
        ' Messages from any earlier attempt are cleared so only this attempt's outcome is shown.
        msg.Clear()

        '############################################
        '
        ' Authenticate the user

        Try
            Dim retval As Boolean = Core.MembershipServices.AuthenticateUser(inUsername.Text, inPassword.Text)
            If retval Then
                Dim ua As New Core.Membership.UserAccount
                ua = Core.MembershipServices.GetUser(inUsername.Text)

                ' If the lookup returns Nothing, the event is logged and no session user is
                ' stored, but the redirect below still happens.
                If Not ua Is Nothing Then
                    Session("AuthenticatedUser") = ua
                Else
                    'This should never really happen.
                    Core.EventLog.LogEvent("Login: ", "Couldn't load username " & inUsername.Text & " after creation.")
                End If

                RedirectOnComplete()
            Else
                ' A plain False result logs the username and shows a generic warning;
                ' status-specific warnings come only from the exception branch below.
                Core.EventLog.LogEvent("Login Failure", "username=" & inUsername.Text)
                msg.ShowWarning("Login Failed<br>Please check your email address and password")
            End If

        Catch exr As Core.Membership.BVMembershipUserException
            ' The membership status picks the warning text, and any other status shows the
            ' exception's own message.
            Select Case exr.Status
                Case Core.Membership.CreateUserStatus.InvalidUserName
                    msg.ShowWarning("That user account wasn't found")
                Case Core.Membership.CreateUserStatus.InvalidPassword
                    msg.ShowWarning("Your password was not validated. Please try again.")
                Case Else
                    msg.ShowWarning(exr.Message)
            End Select

        Catch ex As Core.Exceptions.GarbeTorSecurityException
            msg.ShowWarning(ex.Message)
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

    Private Sub RedirectOnComplete()
        ' The value is Nothing when no ReturnURL arrived on the first load, which sends the user
        ' to admindefault.aspx.
        Dim returnUrl As String = CType(ViewState("ReturnURL"), String)
        If Not returnUrl Is Nothing AndAlso IsLocalUrl(returnUrl) Then
            Response.Redirect(returnUrl, True)
        Else
            Response.Redirect("admindefault.aspx", True)
        End If
    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        ' Any control character, such as an embedded tab or newline, rejects the URL outright.
        For Each c As Char In url
            If Char.IsControl(c) Then Return False
        Next
        If url.StartsWith("\") Then Return False
        ' Rejects "//example.com/x" and "/\example.com/x", which would otherwise pass the relative
        ' check below.
        If url.StartsWith("/") AndAlso url.Length > 1 AndAlso (url(1) = "/"c OrElse url(1) = "\"c) Then Return False
        Dim target As Uri = Nothing
        ' Plain relative forms such as "orders.aspx" or "/admin/x.aspx" are accepted here.
        If Uri.TryCreate(url, UriKind.Relative, target) Then Return True
        If Uri.TryCreate(url, UriKind.Absolute, target) Then
            Return (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) _
                AndAlso String.Equals(target.Host, Request.Url.Host, StringComparison.OrdinalIgnoreCase)
        End If
        Return False
    End Function
End Class
