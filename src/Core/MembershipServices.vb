Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.Encryption

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The store's user accounts (bvc_User): sign-in, lookup, create, update, delete, search, and the
    ''' web service tokens (bvc_AuthenticationToken). Passwords are kept as
    ''' MD5Encryption.Encode(password, Salt), with a random Salt per user.
    ''' </summary>
    Partial Public Class MembershipServices

        ''' <summary>
        ''' Minutes a web service token stays valid after GenerateAuthenticationToken.
        ''' </summary>
        Public Const TokenLifetimeMinutes As Integer = 60

        Private Const UserColumns As String = "ID, UserName, Email, FirstName, LastName, Password, Salt, TaxExempt, PricingLevel, CreationDate, LastLoginDate"
        Private Const ListColumns As String = "ID, UserName, Email, FirstName, LastName, CreationDate, LastLoginDate"

        Private Shared Function ToUser(ByVal row As DataRow) As UserAccount
            If row Is Nothing Then Return Nothing
            Dim u As New UserAccount()
            u.ID = CInt(row("ID"))
            u.UserName = CStr(row("UserName"))
            u.Email = CStr(row("Email"))
            u.FirstName = CStr(row("FirstName"))
            u.LastName = CStr(row("LastName"))
            u.Password = CStr(row("Password"))
            u.Salt = CStr(row("Salt"))
            u.TaxExempt = CInt(row("TaxExempt")) <> 0
            u.PricingLevel = CInt(row("PricingLevel"))
            u.CreationDate = CDate(row("CreationDate"))
            If Not IsDBNull(row("LastLoginDate")) Then u.LastLoginDate = CDate(row("LastLoginDate"))
            Return u
        End Function

        Public Shared Function GetUser(ByVal userName As String) As UserAccount
            Return ToUser(Db.GetRow("SELECT " & UserColumns & " FROM bvc_User WHERE UserName = @p0", userName))
        End Function

        Public Shared Function GetUserByEmail(ByVal email As String) As UserAccount
            Return ToUser(Db.GetRow("SELECT " & UserColumns & " FROM bvc_User WHERE Email = @p0 ORDER BY ID LIMIT 1", email))
        End Function

        Public Shared Function GetUserByID(ByVal userID As Integer) As UserAccount
            Return ToUser(Db.GetRow("SELECT " & UserColumns & " FROM bvc_User WHERE ID = @p0", userID))
        End Function

        ''' <summary>
        ''' True when the password is right, and then records the login time; False when it is wrong.
        ''' Throws BVMembershipUserException with InvalidUserName when no user has that name and with
        ''' InvalidPassword when no password is given.
        ''' </summary>
        Public Shared Function AuthenticateUser(ByVal userName As String, ByVal password As String) As Boolean
            Dim u As UserAccount = GetUser(userName)
            If u Is Nothing Then Throw New BVMembershipUserException(CreateUserStatus.InvalidUserName, "That user account wasn't found.")
            If (password & "").Length = 0 Then Throw New BVMembershipUserException(CreateUserStatus.InvalidPassword, "No password was given.")
            If Not DoPasswordsMatch(password, u) Then Return False
            Db.Execute("UPDATE bvc_User SET LastLoginDate = @p0 WHERE ID = @p1", DateTime.Now, u.ID)
            Return True
        End Function

        Public Shared Function DoPasswordsMatch(ByVal trialPassword As String, ByVal matchUser As UserAccount) As Boolean
            If matchUser Is Nothing Then Return False
            Return New MD5Encryption().Encode(trialPassword & "", matchUser.Salt) = matchUser.Password
        End Function

        Public Shared Function GeneratePassword(ByVal length As Integer) As String
            Return TorriTra.Utilities.PasswordGenerator.GeneratePassword(length)
        End Function

        ''' <summary>
        ''' Creates a user whose email is the user name (the store's user names are email addresses).
        ''' </summary>
        Public Shared Function CreateUser(ByVal userName As String, ByVal password As String) As UserAccount
            Return CreateUser(userName, password, userName, String.Empty, String.Empty)
        End Function

        ''' <summary>
        ''' Creates the user and returns it as saved. Throws BVMembershipUserException:
        ''' MissingRequiredField (no user name), InvalidPassword (empty password), InvalidEmail,
        ''' InvalidData (a value over 255 characters), DuplicateUserName, DuplicateEmail.
        ''' </summary>
        Public Shared Function CreateUser(ByVal userName As String, ByVal password As String, ByVal email As String, ByVal firstName As String, ByVal lastName As String) As UserAccount
            Dim u As New UserAccount()
            u.UserName = (userName & "").Trim()
            u.Email = (email & "").Trim()
            u.FirstName = firstName & ""
            u.LastName = lastName & ""
            If (password & "").Length = 0 Then Throw New BVMembershipUserException(CreateUserStatus.InvalidPassword, "A password is required.")
            CheckUser(u)
            u.Salt = Guid.NewGuid().ToString("N")
            u.Password = New MD5Encryption().Encode(password, u.Salt)
            Dim id As Integer = Db.Insert("INSERT INTO bvc_User (UserName, Email, FirstName, LastName, Password, Salt, TaxExempt, PricingLevel, CreationDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)", _
                u.UserName, u.Email, u.FirstName, u.LastName, u.Password, u.Salt, If(u.TaxExempt, 1, 0), u.PricingLevel, DateTime.Now)
            Return GetUserByID(id)
        End Function

        ''' <summary>
        ''' Checks a user about to be saved; the name and email must not belong to another user.
        ''' </summary>
        Private Shared Sub CheckUser(ByVal u As UserAccount)
            If (u.UserName & "").Trim().Length = 0 Then Throw New BVMembershipUserException(CreateUserStatus.MissingRequiredField, "A username is required.")
            If Not (u.Email & "") Like "*?@?*.?*" Then Throw New BVMembershipUserException(CreateUserStatus.InvalidEmail, "Please enter a valid email address.")
            For Each s As String In New String() {u.UserName, u.Email, u.FirstName, u.LastName}
                If (s & "").Length > 255 Then Throw New BVMembershipUserException(CreateUserStatus.InvalidData, "A value is longer than 255 characters.")
            Next
            Dim other As UserAccount = GetUser(u.UserName)
            If other IsNot Nothing AndAlso other.ID <> u.ID Then Throw New BVMembershipUserException(CreateUserStatus.DuplicateUserName, "A user with this username already exists.")
            other = GetUserByEmail(u.Email)
            If other IsNot Nothing AndAlso other.ID <> u.ID Then Throw New BVMembershipUserException(CreateUserStatus.DuplicateEmail, "A user with this email address already exists.")
        End Sub

        ''' <summary>
        ''' Saves the user's fields as they stand; Password must already be encoded (see
        ''' MD5Encryption). Throws BVMembershipUserException as CreateUser does, and with UpdateFailed
        ''' when no user has this ID.
        ''' </summary>
        Public Shared Function UpdateUser(ByVal user As UserAccount) As Boolean
            CheckUser(user)
            Dim n As Integer = Db.Execute("UPDATE bvc_User SET UserName = @p0, Email = @p1, FirstName = @p2, LastName = @p3, Password = @p4, Salt = @p5, TaxExempt = @p6, PricingLevel = @p7 WHERE ID = @p8", _
                user.UserName.Trim(), user.Email.Trim(), user.FirstName & "", user.LastName & "", user.Password & "", user.Salt & "", If(user.TaxExempt, 1, 0), user.PricingLevel, user.ID)
            If n < 1 Then Throw New BVMembershipUserException(CreateUserStatus.UpdateFailed, "Update to user account failed.")
            ContactServices.Addresses.SaveAddressBook(user)
            Return True
        End Function

        Public Shared Function DeleteUser(ByVal userName As String) As Boolean
            Dim u As UserAccount = GetUser(userName)
            If u Is Nothing Then Return False
            Return DeleteUserByID(u.ID)
        End Function

        ''' <summary>
        ''' Deletes the user with its role memberships, tokens and address book.
        ''' </summary>
        Public Shared Function DeleteUserByID(ByVal userID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_UserRole WHERE UserID = @p0", userID)
            Db.Execute("DELETE FROM bvc_AuthenticationToken WHERE UserID = @p0", userID)
            Db.Execute("DELETE FROM bvc_UserAddress WHERE UserID = @p0", userID)
            Return Db.Execute("DELETE FROM bvc_User WHERE ID = @p0", userID) > 0
        End Function

        Public Shared Function ListAllUsers() As DataSet
            Return Db.InDataSet(Db.GetTable("SELECT " & ListColumns & " FROM bvc_User ORDER BY UserName")).DataSet
        End Function

        ''' <summary>
        ''' Users whose user name starts with a letter from startCharacter to endCharacter (any case).
        ''' </summary>
        Public Shared Function ListAllUsersAlphabetical(ByVal startCharacter As String, ByVal endCharacter As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & ListColumns & " FROM bvc_User WHERE LEFT(UserName, 1) BETWEEN @p0 AND @p1 ORDER BY UserName", startCharacter, endCharacter))
        End Function

        ''' <summary>
        ''' 26 counts: how many user names start with A, B, ... Z (any case).
        ''' </summary>
        Public Shared Function ListAllUsersAlphabeticalCount() As Integer()
            Dim counts(25) As Integer
            For Each row As DataRow In Db.GetTable("SELECT UPPER(LEFT(UserName, 1)) AS Letter, COUNT(*) AS N FROM bvc_User GROUP BY UPPER(LEFT(UserName, 1))").Rows
                Dim i As Integer = Asc(CStr(row("Letter")) & " ") - Asc("A"c)
                If i >= 0 AndAlso i < 26 Then counts(i) = CInt(row("N"))
            Next
            Return counts
        End Function

        ''' <summary>
        ''' Users whose field contains the keyword, by user name; maxResults 0 means no limit.
        ''' </summary>
        Private Shared Function SearchForUsers(ByVal column As String, ByVal keyword As String, ByVal maxResults As Integer) As DataSet
            Dim sql As String = "SELECT " & ListColumns & " FROM bvc_User WHERE " & column & " LIKE CONCAT('%', @p0, '%') ORDER BY UserName"
            If maxResults > 0 Then sql &= " LIMIT @p1"
            Return Db.InDataSet(Db.GetTable(sql, keyword & "", maxResults)).DataSet
        End Function

        Public Shared Function SearchForUsersByUsername(ByVal keyword As String, ByVal maxResults As Integer) As DataSet
            Return SearchForUsers("UserName", keyword, maxResults)
        End Function

        Public Shared Function SearchForUsersByEmail(ByVal keyword As String, ByVal maxResults As Integer) As DataSet
            Return SearchForUsers("Email", keyword, maxResults)
        End Function

        Public Shared Function SearchForUsersByFirstName(ByVal keyword As String, ByVal maxResults As Integer) As DataSet
            Return SearchForUsers("FirstName", keyword, maxResults)
        End Function

        Public Shared Function SearchForUsersByLastName(ByVal keyword As String, ByVal maxResults As Integer) As DataSet
            Return SearchForUsers("LastName", keyword, maxResults)
        End Function

        ''' <summary>
        ''' Signs a web service client in. Right user name and password: a new token, valid for
        ''' TokenLifetimeMinutes. Otherwise a token with TokenRejected set and no TokenID.
        ''' </summary>
        Public Shared Function GenerateAuthenticationToken(ByVal userName As String, ByVal password As String) As AuthenticationToken
            Dim t As New AuthenticationToken()
            t.UserName = userName & ""
            Dim signedIn As Boolean = False
            Try
                signedIn = AuthenticateUser(userName, password)
            Catch ex As BVMembershipUserException
            End Try
            If Not signedIn Then
                t.TokenRejected = True
                Return t
            End If
            Db.Execute("DELETE FROM bvc_AuthenticationToken WHERE Expires < @p0", DateTime.Now)
            t.TokenID = Guid.NewGuid().ToString()
            t.Expires = DateTime.Now.AddMinutes(TokenLifetimeMinutes)
            Db.Execute("INSERT INTO bvc_AuthenticationToken (TokenID, UserID, Expires) VALUES (@p0, @p1, @p2)", t.TokenID, GetUser(userName).ID, t.Expires)
            Return t
        End Function

        ''' <summary>
        ''' The token with this ID, or Nothing when there is none or it has expired.
        ''' </summary>
        Public Shared Function GetToken(ByVal tokenID As String) As AuthenticationToken
            Dim row As DataRow = Db.GetRow("SELECT t.TokenID, t.Expires, u.UserName FROM bvc_AuthenticationToken t JOIN bvc_User u ON u.ID = t.UserID WHERE t.TokenID = @p0 AND t.Expires > @p1", tokenID, DateTime.Now)
            If row Is Nothing Then Return Nothing
            Dim t As New AuthenticationToken()
            t.TokenID = CStr(row("TokenID"))
            t.Expires = CDate(row("Expires"))
            t.UserName = CStr(row("UserName"))
            Return t
        End Function

        Public Shared Function IsTokenValid(ByVal tokenID As String) As Boolean
            Return GetToken(tokenID) IsNot Nothing
        End Function

        Public Shared Function IsThisTokenValid(ByVal t As AuthenticationToken) As Boolean
            Return t IsNot Nothing AndAlso IsTokenValid(t.TokenID)
        End Function

        ''' <summary>
        ''' Puts the product on the user's wish list (bvc_WishList); a product already there stays
        ''' once. False when there is no user: a visitor who is not signed in has no wish list.
        ''' </summary>
        Public Shared Function WishListAdd(ByVal u As UserAccount, ByVal productID As String) As Boolean
            If u Is Nothing Then Return False
            Return WishListAdd(u.ID, productID)
        End Function

        Public Shared Function WishListAdd(ByVal userID As Integer, ByVal productID As String) As Boolean
            Db.Execute("CALL bvc_WishList_i(@p0, @p1)", userID, productID & "")
            Return True
        End Function

    End Class

End Namespace
