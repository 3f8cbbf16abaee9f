' A login user control. On the first request it fills the labels, the validator icons and the
' button image, and prefills the username. An authenticated user's name is used if there is one;
' otherwise the name comes from the cookie named by WebAppSettings.UserCookieName. On the button
' click it runs its own validation, then passes the username, password and remember-me flag to
' SOLNOROStore.LoginUser. Success raises LoginCompleted for the hosting page to act on; a failed
' login or an exception writes a message into lblErrorMessage instead. The control itself never
' redirects.
Imports System.Web
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core

Public Class LoginControl
    Inherits System.Web.UI.UserControl


    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents lblErrorMessage As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsername As System.Web.UI.WebControls.Label
    Protected WithEvents inUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents val2Username As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents valUsername As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents lblPassword As System.Web.UI.WebControls.Label
    Protected WithEvents inPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents val2password As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents valPassword As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents inRememberMe As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnDoLogin As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkForgotPassword As System.Web.UI.WebControls.HyperLink
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Raised only after LoginUser returns True. Sender is this control and the args are empty, so
    ''' handlers read UserName for details.
    ''' </summary>
    Public Event LoginCompleted(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Property UserName() As String
        Get
            ' Get trims whitespace but Set stores the value as given. LoginUser is passed the
            ' untrimmed inUsername.Text, not this property.
            Return Me.inUsername.Text.Trim()
        End Get
        Set(ByVal Value As String)
            Me.inUsername.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Everything here runs only on the first request; on postbacks the controls keep these values
    ''' through view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here
        If Not Page.IsPostBack Then
            ' set icons and images for validators and buttons
            btnDoLogin.ImageUrl = ImageHelper.GetThemedButton("Login.gif")

            ' set form labels
            Me.lblUsername.Text = Content.SiteTerms.GetTerm("Username")
            Me.lblPassword.Text = Content.SiteTerms.GetTerm("Password")

            ' An authenticated user's name takes priority over the cookie; anonymous visitors get
            ' the remembered username if the cookie exists.
            If Not SOLNOROStore.IsUserAuthenticated Then
                ' read cookies from client machine
                Dim myCookie As HttpCookie = Request.Cookies(WebAppSettings.UserCookieName)
                'Populate UI controls from the cookies
                If Not myCookie Is Nothing Then
                    Me.inUsername.Text = myCookie.Value
                End If
                ' This only drops the local reference; the client's cookie is left untouched.
                myCookie = Nothing
            Else
                inUsername.Text = SOLNOROStore.GetCurrentUser().UserName
            End If
            ' Each validator's inline Text becomes the error icon markup, so a failing field shows
            ' an icon beside it.
            val2password.Text = ImageHelper.GetErrorIconTag()
            val2Username.Text = ImageHelper.GetErrorIconTag()
            valPassword.Text = ImageHelper.GetErrorIconTag()
            valUsername.Text = ImageHelper.GetErrorIconTag()
        End If
    End Sub

    Private Sub btnDoLogin_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDoLogin.Click
        ' Validation is forced here (see ValidateControls), so input that fails the validators
        ' never reaches LoginUser.
        If ValidateControls() Then
            Try
                ' LoginUser signals an ordinary rejection by returning False; membership problems
                ' arrive as a BVMembershipUserException carrying a status.
                If SOLNOROStore.LoginUser(Me.inUsername.Text, Me.inPassword.Text, Me.inRememberMe.Checked) Then
                    RaiseEvent LoginCompleted(Me, EventArgs.Empty)
                Else
                    ' Only the username is written to the event log, never the password.
                    EventLog.LogEvent("Login Failure", "username=" & Me.inUsername.Text)
                    Me.lblErrorMessage.Text = "Login Failed<br>Please check your email address and password"
                End If
            Catch bue As BVMembershipUserException
                ' Status values from CreateUserStatus are mapped to fixed messages; any other
                ' status shows the exception's own message.
                Select Case bue.Status
                    Case CreateUserStatus.DuplicateEmail
                        Me.lblErrorMessage.Text = "Please check your password and try again."
                    Case CreateUserStatus.DuplicateUserName
                        Me.lblErrorMessage.Text = "Please check your email address and try again."
                    Case CreateUserStatus.UserRejected
                        Me.lblErrorMessage.Text = "The system is unable to process your login at this time. Please contact a system administrator for more information."
                    Case Else
                        Me.lblErrorMessage.Text = bue.Message
                End Select
            Catch ex As Exception
                ' Any other exception's message is shown to the user unchanged.
                Me.lblErrorMessage.Text = ex.Message
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when all four validators pass. Both inputs are first reset to FormInput,
    ''' so a field fixed since the last attempt loses its error style. A field is flagged if either
    ''' its required or its pattern validator fails. Example: an empty password fails val2password,
    ''' while the pattern validator passes on empty input, so inPassword gets FormInputError and the
    ''' result is False.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        valUsername.Validate()
        val2Username.Validate()
        valPassword.Validate()
        val2password.Validate()

        ' check validity by control properies rather than Page.Isvalid
        ' which fails whever a PostBack event was NOT caused by a validation control
        Dim blnIsValid As Boolean = True

        inUsername.CssClass = "FormInput"
        inPassword.CssClass = "FormInput"

        If valUsername.IsValid = False Then
            blnIsValid = False
            inUsername.CssClass = "FormInputError"
        End If
        If val2Username.IsValid = False Then
            blnIsValid = False
            inUsername.CssClass = "FormInputError"
        End If
        If valPassword.IsValid = False Then
            blnIsValid = False
            inPassword.CssClass = "FormInputError"
        End If
        If val2password.IsValid = False Then
            blnIsValid = False
            inPassword.CssClass = "FormInputError"
        End If

        Return blnIsValid

    End Function

End Class
