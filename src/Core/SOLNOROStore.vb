Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The current visitor's session: who is signed in, what they may do, and their cart. The
    ''' signed-in user is kept in Session("AuthenticatedUser") and the cart's order id in
    ''' Session("cartID").
    ''' </summary>
    Partial Public Class SOLNOROStore

        Private Shared ReadOnly Property Session() As System.Web.SessionState.HttpSessionState
            Get
                If HttpContext.Current Is Nothing Then Return Nothing
                Return HttpContext.Current.Session
            End Get
        End Property

        Public Shared Function IsUserAuthenticated() As Boolean
            Return GetCurrentUser() IsNot Nothing
        End Function

        Public Shared Function GetCurrentUser() As Membership.UserAccount
            If Session Is Nothing Then Return Nothing
            Return TryCast(Session("AuthenticatedUser"), Membership.UserAccount)
        End Function

        ''' <summary>
        ''' Signs the user in for this session; with rememberMe the user name is kept in a cookie
        ''' that pre-fills the login form. False for a wrong password.
        ''' </summary>
        Public Shared Function LoginUser(ByVal userName As String, ByVal password As String, ByVal rememberMe As Boolean) As Boolean
            If Not MembershipServices.AuthenticateUser(userName, password) Then Return False
            Session("AuthenticatedUser") = MembershipServices.GetUser(userName)
            If rememberMe Then
                Dim c As New HttpCookie(WebAppSettings.UserCookieName, userName)
                c.Expires = DateTime.Now.AddYears(1)
                HttpContext.Current.Response.Cookies.Add(c)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Saves the signed-in user's changes and keeps the session's copy in step.
        ''' </summary>
        Public Shared Sub UpdateCurrentUser(ByVal u As Membership.UserAccount)
            MembershipServices.UpdateUser(u)
            Session("AuthenticatedUser") = MembershipServices.GetUserByID(u.ID)
        End Sub

        ''' <summary>
        ''' True when a user is signed in and holds every one of the permissions.
        ''' </summary>
        Public Shared Function AuthorizeCurrentUser(ByVal ParamArray permissions() As Security.RolePermission) As Boolean
            Dim u As Membership.UserAccount = GetCurrentUser()
            If u Is Nothing Then Return False
            Return SecurityServices.Roles.UserHasPermissions(u.UserName, permissions)
        End Function

        ''' <summary>
        ''' Gate of the admin area: a visitor who is not signed in goes to the admin login page with
        ''' a return URL; a user without the permissions goes to nopermission.aspx.
        ''' </summary>
        Public Shared Sub CheckThisPage(ByVal ParamArray permissions() As Security.RolePermission)
            Dim context As HttpContext = HttpContext.Current
            If Not IsUserAuthenticated() Then
                context.Response.Redirect(WebAppSettings.SiteSecureRoot & "BVAdmin/Login.aspx?ReturnURL=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            ElseIf Not AuthorizeCurrentUser(permissions) Then
                context.Response.Redirect(WebAppSettings.SiteSecureRoot & "BVAdmin/nopermission.aspx")
            End If
        End Sub

        Public Shared Function UserHasCart() As Boolean
            If Session Is Nothing OrElse Session("cartID") Is Nothing Then Return False
            Return OrderServices.GetExistingOrder(CInt(Session("cartID"))) IsNot Nothing
        End Function

        ''' <summary>
        ''' The cart of this session. When the session has none, or its order is gone, a new cart
        ''' of the signed-in user (or of no user) is created and kept as the session's.
        ''' </summary>
        Public Shared Function GetCurrentShoppingCart() As Orders.Order
            If Session Is Nothing Then Return Nothing
            Dim cart As Orders.Order = Nothing
            If Session("cartID") IsNot Nothing Then cart = OrderServices.GetExistingOrder(CInt(Session("cartID")))
            If cart Is Nothing Then
                Dim u As Membership.UserAccount = GetCurrentUser()
                cart = OrderServices.CreateNewCart(If(u Is Nothing, 0, u.ID))
                Session("cartID") = cart.ID
            End If
            Return cart
        End Function

    End Class

End Namespace
