Imports System.Web
Imports TorriTra.IXNOTRO.Core

Partial Class Checkout_Login

    Inherits BaseStorePage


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
        ' Marks the checkout login page as requiring SSL. It is set during Init, so the flag is in
        ' place before Page_Load runs.
        Me.RequiresSSL = True
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            Me.CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
            Me.PageTitle = "Login"
        End If
        ' Tokens are read only on the first request. They are read before the cookie step, so a
        ' user name they supply is not overwritten.
        If Not Page.IsPostBack Then
            GetPassedAuthenticationTokens()
        End If
        ' Runs on every request, postbacks included. The remembered-user cookie fills the name
        ' only when nothing has been entered or passed in.
        If LoginControl1.UserName.Length < 1 Then
            PopulateRememberedUsers()
        End If
    End Sub

    ''' <summary>
    ''' Reads optional encrypted query values. CID picks an existing order as the session cart. AUID
    ''' signs a user in directly and goes on to checkout. UN, read only when AUID is absent,
    ''' prefills the user name. A missing or empty value skips its step, because VB compares Nothing
    ''' as an empty string. A decoded value that isn't numeric makes the Integer conversion throw.
    ''' </summary>
    Private Sub GetPassedAuthenticationTokens()
        Dim Enc As New TorriTra.Encryption.DesEncryption
        If Request.Params("CID") <> Nothing Then
            Dim order As Orders.Order
            order = OrderServices.GetExistingOrder(CType(Enc.Decode(Request.Params("CID")), Integer))
            If Not order Is Nothing Then
                Session.Item("cartID") = order.ID
            End If
            order = Nothing
        End If
        If Request.Params("AUID") <> Nothing Then
            Dim userID As Integer = CType(Enc.Decode(Request.Params("AUID")), Integer)
            Dim user As Membership.UserAccount
            user = MembershipServices.GetUserByID(userID)
            ' When no account matches, PopulateLoginForm is asked to fill the user name from the
            ' same ID.
            If Not user Is Nothing Then
                Session.Item("AuthenticatedUser") = user
                AssignOrderToUser(user.ID, user.UserName)
                SOLNOROStore.RunCheckout()
            Else
                'user couldn't be authenticated
                PopulateLoginForm(userID)
            End If
        Else
            If Request.Params("UN") <> Nothing Then
                LoginControl1.UserName = Enc.Decode(Request.Params("UN"))
            End If
        End If
        Enc = Nothing

    End Sub

    Private Sub PopulateLoginForm(ByVal userID As Integer)
        Dim u As Membership.UserAccount = MembershipServices.GetUserByID(userID)
        ' Leaves the form untouched when the ID matches no account.
        If Not u Is Nothing Then
            Me.LoginControl1.UserName = u.UserName
        End If
        u = Nothing
    End Sub
    Private Sub PopulateRememberedUsers()

        ' The cookie named by WebAppSettings.UserCookieName supplies the user name as its plain
        ' value. With no cookie the box stays as it is.
        Dim cookie As HttpCookie = Request.Cookies.Item(WebAppSettings.UserCookieName)
        If Not cookie Is Nothing Then
            LoginControl1.UserName = cookie.Value
        End If
        cookie = Nothing

    End Sub

    ''' <summary>
    ''' Stamps the current shopping cart with the user ID and user name from
    ''' SOLNOROStore.GetCurrentUser, then saves it. When there is no cart, nothing is saved.
    ''' </summary>
    Private Sub AssignOrderToUser(ByVal userID As Integer, ByVal userName As String)
        Dim order As Orders.Order = SOLNOROStore.GetCurrentShoppingCart()
        If Not order Is Nothing Then
            order.UserID = SOLNOROStore.GetCurrentUser.ID
            order.UserName = SOLNOROStore.GetCurrentUser.UserName
            OrderServices.SaveOrder(order)
        End If
        order = Nothing
    End Sub

    ''' <summary>
    ''' Handles both the existing-user login control and the new-user control, so signing in and
    ''' registering both go on to checkout.
    ''' </summary>
    Private Sub LoginControl1_LoginCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoginControl1.LoginCompleted, NewUserControl1.LoginCompleted
        SOLNOROStore.RunCheckout()
    End Sub

End Class
