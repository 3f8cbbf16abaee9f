Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Security

Namespace TorriTra.IXNOTRO.Core.SecurityServices

    ''' <summary>
    ''' Roles (bvc_Role), their members (bvc_UserRole) and the permissions each grants
    ''' (bvc_RolePermission). Users and roles are named; a user holds every permission of every role
    ''' it is in. The add and remove methods return False when a named user or role does not exist
    ''' (after doing the rest of the work).
    ''' </summary>
    Public Class Roles

        ''' <summary>
        ''' Every caller reads 0 as meaning there is no role with that name, so a real role's ID is
        ''' taken to be above 0.
        ''' </summary>
        Private Shared Function RoleID(ByVal roleName As String) As Integer
            Return CInt(Db.Scalar("SELECT ID FROM bvc_Role WHERE RoleName = @p0", roleName))
        End Function

        ''' <summary>
        ''' ChangeMembers looks this up once per user name and treats 0 as a missing user, just as
        ''' RoleID's 0 means a missing role.
        ''' </summary>
        Private Shared Function UserID(ByVal userName As String) As Integer
            Return CInt(Db.Scalar("SELECT ID FROM bvc_User WHERE UserName = @p0", userName))
        End Function

        ''' <summary>
        ''' Returns the first column of each row as strings, in the query's row order, so the
        ''' caller's ORDER BY decides the order. With no rows, the bound is -1 and the result is an
        ''' empty array, not Nothing.
        ''' </summary>
        Private Shared Function Column(ByVal sql As String, ByVal arg As String) As String()
            Dim dt As DataTable = Db.GetTable(sql, arg)
            Dim result(dt.Rows.Count - 1) As String
            For i As Integer = 0 To dt.Rows.Count - 1
                result(i) = CStr(dt.Rows(i)(0))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Each stored PermissionID integer is cast straight to RolePermission. An integer that is
        ''' not one of the enum's named members still comes back as that value, unchecked. Like
        ''' Column, this gives an empty array when no rows match.
        ''' </summary>
        Private Shared Function ReadPermissions(ByVal sql As String, ByVal arg As String) As RolePermission()
            Dim dt As DataTable = Db.GetTable(sql, arg)
            Dim result(dt.Rows.Count - 1) As RolePermission
            For i As Integer = 0 To dt.Rows.Count - 1
                result(i) = CType(CInt(dt.Rows(i)(0)), RolePermission)
            Next
            Return result
        End Function

#Region " Roles "

        ''' <summary>
        ''' All roles (columns ID, RoleName) by name; the table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAllRoles() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, RoleName FROM bvc_Role ORDER BY RoleName"))
        End Function

        Public Shared Function RoleExists(ByVal roleName As String) As Boolean
            ' Relies on RoleID returning 0 when no row matches.
            Return RoleID(roleName) > 0
        End Function

        ''' <summary>
        ''' False when the name is empty or the role exists already.
        ''' </summary>
        Public Shared Function CreateRole(ByVal roleName As String) As Boolean
            ' Appending "" turns Nothing into "", so a Nothing or blank name fails the length
            ' check. The trimmed name is both checked and stored, so " Admin " is refused when
            ' "Admin" exists, and is otherwise saved as "Admin".
            roleName = (roleName & "").Trim()
            If roleName.Length = 0 OrElse RoleExists(roleName) Then Return False
            ' The new ID from Db.Insert is not used. The existence check and the insert are two
            ' separate statements.
            Db.Insert("INSERT INTO bvc_Role (RoleName) VALUES (@p0)", roleName)
            Return True
        End Function

        ''' <summary>
        ''' Deletes the role with its memberships and permissions; False when there is no such role.
        ''' </summary>
        Public Shared Function DeleteRole(ByVal roleName As String) As Boolean
            Dim id As Integer = RoleID(roleName)
            If id = 0 Then Return False
            ' Memberships and permissions go before the role row, so neither table keeps rows for
            ' the deleted role's ID.
            Db.Execute("DELETE FROM bvc_UserRole WHERE RoleID = @p0", id)
            Db.Execute("DELETE FROM bvc_RolePermission WHERE RoleID = @p0", id)
            Db.Execute("DELETE FROM bvc_Role WHERE ID = @p0", id)
            Return True
        End Function

#End Region

#Region " Members "

        ''' <summary>
        ''' Works through every user and role pair. A missing user or role only clears ok, and the
        ''' loop goes on, so the valid pairs are still applied. Example: users {a, ghost} and roles
        ''' {r1, r2} put a into r1 and r2, and return False because of ghost. Empty arrays do
        ''' nothing and return True.
        ''' </summary>
        Private Shared Function ChangeMembers(ByVal add As Boolean, ByVal userNames() As String, ByVal roleNames() As String) As Boolean
            Dim ok As Boolean = True
            For Each userName As String In userNames
                Dim uid As Integer = UserID(userName)
                For Each roleName As String In roleNames
                    ' RoleID is queried again for every user, so n users and m roles make n×m role
                    ' lookups.
                    Dim rid As Integer = RoleID(roleName)
                    If uid = 0 OrElse rid = 0 Then
                        ok = False
                    ElseIf add Then
                        ' INSERT IGNORE turns any row the table's keys reject into a no-op instead
                        ' of an error. A repeated add therefore does not fail the call.
                        Db.Execute("INSERT IGNORE INTO bvc_UserRole (UserID, RoleID) VALUES (@p0, @p1)", uid, rid)
                    Else
                        ' Removing a pair that was never a member affects no rows and leaves ok
                        ' True.
                        Db.Execute("DELETE FROM bvc_UserRole WHERE UserID = @p0 AND RoleID = @p1", uid, rid)
                    End If
                Next
            Next
            Return ok
        End Function

        ''' <summary>
        ''' All eight add and remove overloads below only wrap single names in one-element arrays.
        ''' They share ChangeMembers' rule of partial success with False.
        ''' </summary>
        Public Shared Function AddUserToRole(ByVal userName As String, ByVal roleName As String) As Boolean
            Return ChangeMembers(True, New String() {userName}, New String() {roleName})
        End Function

        Public Shared Function AddUserToRoles(ByVal userName As String, ByVal roleNames() As String) As Boolean
            Return ChangeMembers(True, New String() {userName}, roleNames)
        End Function

        Public Shared Function AddUsersToRole(ByVal userNames() As String, ByVal roleName As String) As Boolean
            Return ChangeMembers(True, userNames, New String() {roleName})
        End Function

        Public Shared Function AddUsersToRoles(ByVal userNames() As String, ByVal roleNames() As String) As Boolean
            Return ChangeMembers(True, userNames, roleNames)
        End Function

        Public Shared Function RemoveUserFromRole(ByVal userName As String, ByVal roleName As String) As Boolean
            Return ChangeMembers(False, New String() {userName}, New String() {roleName})
        End Function

        Public Shared Function RemoveUserFromRoles(ByVal userName As String, ByVal roleNames() As String) As Boolean
            Return ChangeMembers(False, New String() {userName}, roleNames)
        End Function

        Public Shared Function RemoveUsersFromRole(ByVal userNames() As String, ByVal roleName As String) As Boolean
            Return ChangeMembers(False, userNames, New String() {roleName})
        End Function

        Public Shared Function RemoveUsersFromRoles(ByVal userNames() As String, ByVal roleNames() As String) As Boolean
            Return ChangeMembers(False, userNames, roleNames)
        End Function

        ''' <summary>
        ''' Names of the roles the user is in, by name.
        ''' </summary>
        Public Shared Function GetRolesForUser(ByVal userName As String) As String()
            ' A user with no roles, or a user name that does not exist, gives an empty array.
            Return Column("SELECT r.RoleName FROM bvc_Role r JOIN bvc_UserRole ur ON ur.RoleID = r.ID JOIN bvc_User u ON u.ID = ur.UserID WHERE u.UserName = @p0 ORDER BY r.RoleName", userName)
        End Function

        ''' <summary>
        ''' Names of the roles the user is not in, by name.
        ''' </summary>
        Public Shared Function GetNonRolesForUser(ByVal userName As String) As String()
            ' For a user name that does not exist, the subquery matches nothing, so every role is
            ' returned.
            Return Column("SELECT RoleName FROM bvc_Role WHERE ID NOT IN (SELECT ur.RoleID FROM bvc_UserRole ur JOIN bvc_User u ON u.ID = ur.UserID WHERE u.UserName = @p0) ORDER BY RoleName", userName)
        End Function

        ''' <summary>
        ''' User names of the role's members, by name.
        ''' </summary>
        Public Shared Function GetUsersInRole(ByVal roleName As String) As String()
            ' An unknown role name gives an empty array.
            Return Column("SELECT u.UserName FROM bvc_User u JOIN bvc_UserRole ur ON ur.UserID = u.ID JOIN bvc_Role r ON r.ID = ur.RoleID WHERE r.RoleName = @p0 ORDER BY u.UserName", roleName)
        End Function

        ''' <summary>
        ''' User names of the users not in the role, by name.
        ''' </summary>
        Public Shared Function GetUsersNotInRole(ByVal roleName As String) As String()
            ' For an unknown role name, the subquery is empty, so every user is returned.
            Return Column("SELECT UserName FROM bvc_User WHERE ID NOT IN (SELECT ur.UserID FROM bvc_UserRole ur JOIN bvc_Role r ON r.ID = ur.RoleID WHERE r.RoleName = @p0) ORDER BY UserName", roleName)
        End Function

#End Region

#Region " Permissions "

        ''' <summary>
        ''' Loops role first. A missing role clears ok and is skipped, and the other roles still get
        ''' every permission change. Permissions are stored by their integer value.
        ''' </summary>
        Private Shared Function ChangePermissions(ByVal add As Boolean, ByVal perms() As RolePermission, ByVal roleNames() As String) As Boolean
            Dim ok As Boolean = True
            For Each roleName As String In roleNames
                Dim rid As Integer = RoleID(roleName)
                If rid = 0 Then
                    ok = False
                Else
                    For Each p As RolePermission In perms
                        If add Then
                            ' INSERT IGNORE makes granting a permission the role already holds a
                            ' no-op, as far as the table's keys reject the duplicate.
                            Db.Execute("INSERT IGNORE INTO bvc_RolePermission (RoleID, PermissionID) VALUES (@p0, @p1)", rid, CInt(p))
                        Else
                            Db.Execute("DELETE FROM bvc_RolePermission WHERE RoleID = @p0 AND PermissionID = @p1", rid, CInt(p))
                        End If
                    Next
                End If
            Next
            Return ok
        End Function

        ''' <summary>
        ''' These eight overloads only wrap single values in arrays for ChangePermissions.
        ''' </summary>
        Public Shared Function AddPermissionToRole(ByVal permission As RolePermission, ByVal roleName As String) As Boolean
            Return ChangePermissions(True, New RolePermission() {permission}, New String() {roleName})
        End Function

        Public Shared Function AddPermissionsToRole(ByVal permissions() As RolePermission, ByVal roleName As String) As Boolean
            Return ChangePermissions(True, permissions, New String() {roleName})
        End Function

        Public Shared Function AddPermissionToRoles(ByVal permission As RolePermission, ByVal roleNames() As String) As Boolean
            Return ChangePermissions(True, New RolePermission() {permission}, roleNames)
        End Function

        Public Shared Function AddPermissionsToRoles(ByVal permissions() As RolePermission, ByVal roleNames() As String) As Boolean
            Return ChangePermissions(True, permissions, roleNames)
        End Function

        Public Shared Function RemovePermissionFromRole(ByVal permission As RolePermission, ByVal roleName As String) As Boolean
            Return ChangePermissions(False, New RolePermission() {permission}, New String() {roleName})
        End Function

        Public Shared Function RemovePermissionsFromRole(ByVal permissions() As RolePermission, ByVal roleName As String) As Boolean
            Return ChangePermissions(False, permissions, New String() {roleName})
        End Function

        Public Shared Function RemovePermissionFromRoles(ByVal permission As RolePermission, ByVal roleNames() As String) As Boolean
            Return ChangePermissions(False, New RolePermission() {permission}, roleNames)
        End Function

        Public Shared Function RemovePermissionsFromRoles(ByVal permissions() As RolePermission, ByVal roleNames() As String) As Boolean
            Return ChangePermissions(False, permissions, roleNames)
        End Function

        Public Shared Function GetRolePermissions(ByVal roleName As String) As RolePermission()
            ' Ordered by the permissions' integer values, not by name.
            Return ReadPermissions("SELECT p.PermissionID FROM bvc_RolePermission p JOIN bvc_Role r ON r.ID = p.RoleID WHERE r.RoleName = @p0 ORDER BY p.PermissionID", roleName)
        End Function

        Public Shared Function RoleHasPermission(ByVal roleName As String, ByVal permission As RolePermission) As Boolean
            ' Reads the whole permission list for each call. An unknown role has none, so the
            ' result is False.
            Return Array.IndexOf(GetRolePermissions(roleName), permission) >= 0
        End Function

        ''' <summary>
        ''' Every permission the user holds through its roles.
        ''' </summary>
        Public Shared Function GetPermissionsForUser(ByVal userName As String) As RolePermission()
            ' DISTINCT lists a permission granted by two of the user's roles only once.
            Return ReadPermissions("SELECT DISTINCT p.PermissionID FROM bvc_RolePermission p JOIN bvc_UserRole ur ON ur.RoleID = p.RoleID JOIN bvc_User u ON u.ID = ur.UserID WHERE u.UserName = @p0 ORDER BY p.PermissionID", userName)
        End Function

        Public Shared Function UserHasPermission(ByVal userName As String, ByVal permission As RolePermission) As Boolean
            ' The single permission reaches UserHasPermissions through its ParamArray, so it gets
            ' the same exemption for Customer.
            Return UserHasPermissions(userName, permission)
        End Function

        ''' <summary>
        ''' True when the user holds ALL of the permissions (the pages pass several to require each
        ''' of them, as separate CheckThisPage calls do). Every user holds Customer: the store's
        ''' accounts are its customers (the customer's own order page asks for it).
        ''' </summary>
        Public Shared Function UserHasPermissions(ByVal userName As String, ByVal ParamArray permissions() As RolePermission) As Boolean
            ' The held permissions are read once and then checked against each required one. An
            ' empty permissions list returns True.
            Dim held() As RolePermission = GetPermissionsForUser(userName)
            For Each p As RolePermission In permissions
                ' Customer is never looked up. For example, UserHasPermissions("nobody", Customer)
                ' is True even for a user name with no roles or no account. Asking for Customer
                ' together with another permission still needs that other permission.
                If p <> RolePermission.Customer AndAlso Array.IndexOf(held, p) < 0 Then Return False
            Next
            Return True
        End Function

#End Region

    End Class

End Namespace
