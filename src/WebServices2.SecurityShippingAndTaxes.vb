' Exposes role and permission management, shipping methods and packages, and tax classes and taxes
' as SOAP web methods on a partial web service class. A token-checked method asks
' SecurityServices.WebServiceTokens whether the caller's token ID grants one RolePermission for
' its area: SecurityServices, ShippingServices or TaxServices. Only when that check passes is the
' call forwarded to the matching SecurityServices.Roles, ShippingServices or TaxServices member,
' and that member's result is returned. On rejection the method sets TokenRejected on the ByRef
' token and returns a default value without calling the service. Clients must read TokenRejected
' to tell a rejection from a real False, Nothing or empty result.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports TorriTra.IXNOTRO
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.Utilities

Partial Public Class WebServices2
    Inherits WebService

#Region " SecurityServices.Roles Methods "

    ''' <summary>
    ''' Creates a role by name after the token check. Because token is ByRef, the web service
    ''' framework sends its final state back in the SOAP response, so the client learns of a
    ''' rejection through TokenRejected. A False result alone does not show whether the token was
    ''' refused or the role store declined the create.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_CreateRole(ByRef token As AuthenticationToken, ByVal roleName As String) As Boolean
        ' One SecurityServices permission gates this whole region, read-only lookups and changes
        ' alike, so a token allowed to list roles may also create, delete and regrant them.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            ' Set before returning so the flag travels back with the ByRef token. The role store
            ' is not touched on this path.
            token.TokenRejected = True
            Return False
        End If
        ' The role store's Boolean is passed through as is, with no check on roleName here, so
        ' handling of empty or duplicate names rests with Roles.CreateRole.
        Return SecurityServices.Roles.CreateRole(roleName)
    End Function


    ''' <summary>
    ''' Deletes a role by name after the same token check. Whether users still assigned to the role
    ''' affect the delete is left to Roles.DeleteRole, since nothing here looks at membership.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_DeleteRole(ByRef token As AuthenticationToken, ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.DeleteRole(roleName)
    End Function


    ''' <summary>
    ''' Adds one user to one role. This and the next three methods differ only in whether single
    ''' names or arrays are sent for users and roles.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddUserToRole(ByRef token As AuthenticationToken, ByVal userName As String, ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddUserToRole(userName, roleName)
    End Function


    ''' <summary>
    ''' The roleNames array is forwarded as received, so a Nothing or empty array reaches
    ''' Roles.AddUserToRoles without any check here.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddUserToRoles(ByRef token As AuthenticationToken, ByVal userName As String, ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddUserToRoles(userName, roleNames)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_AddUsersToRole(ByRef token As AuthenticationToken, ByVal userNames As String(), ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddUsersToRole(userNames, roleName)
    End Function


    ''' <summary>
    ''' Both arrays go to the role store together; how the user and role lists are combined is
    ''' decided by Roles.AddUsersToRoles, not here.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddUsersToRoles(ByRef token As AuthenticationToken, ByVal userNames As String(), ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddUsersToRoles(userNames, roleNames)
    End Function


    ''' <summary>
    ''' Removes one user from one role. This and the next three methods mirror the four add methods,
    ''' with the same single and array forms and the same rejection result.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_RemoveUserFromRole(ByRef token As AuthenticationToken, ByVal userName As String, ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemoveUserFromRole(userName, roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemoveUserFromRoles(ByRef token As AuthenticationToken, ByVal userName As String, ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemoveUserFromRoles(userName, roleNames)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemoveUsersFromRole(ByRef token As AuthenticationToken, ByVal userNames As String(), ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemoveUsersFromRole(userNames, roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemoveUsersFromRoles(ByRef token As AuthenticationToken, ByVal userNames As String(), ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemoveUsersFromRoles(userNames, roleNames)
    End Function


    ''' <summary>
    ''' Looks up the role names for one user and returns them as a string array.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetRolesForUser(ByRef token As AuthenticationToken, ByVal userName As String) As String()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            ' Nothing rather than an empty array is returned on rejection, so clients must allow
            ' for a missing array as well as reading TokenRejected.
            Return Nothing
        End If
        Return SecurityServices.Roles.GetRolesForUser(userName)
    End Function


    ''' <summary>
    ''' Uses the same token check and the same Nothing-on-rejection rule as GetRolesForUser, with
    ''' the list itself built by Roles.GetNonRolesForUser.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetNonRolesForUser(ByRef token As AuthenticationToken, ByVal userName As String) As String()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return SecurityServices.Roles.GetNonRolesForUser(userName)
    End Function


    ''' <summary>
    ''' Lists the user names that Roles.GetUsersInRole returns for one role name. It returns Nothing
    ''' when the token is refused.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetUsersInRole(ByRef token As AuthenticationToken, ByVal roleName As String) As String()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return SecurityServices.Roles.GetUsersInRole(roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_GetUsersNotInRole(ByRef token As AuthenticationToken, ByVal roleName As String) As String()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return SecurityServices.Roles.GetUsersNotInRole(roleName)
    End Function


    ''' <summary>
    ''' Permissions travel as Security.RolePermission enum values, the same enum whose
    ''' SecurityServices, ShippingServices and TaxServices values gate the methods of this class.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetRolePermissions(ByRef token As AuthenticationToken, ByVal roleName As String) As Security.RolePermission()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return SecurityServices.Roles.GetRolePermissions(roleName)
    End Function


    ''' <summary>
    ''' Granting a permission to a role needs only the SecurityServices permission on the caller's
    ''' token, whatever permission is being granted.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddPermissionToRole(ByRef token As AuthenticationToken, ByVal permission As Security.RolePermission, ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddPermissionToRole(permission, roleName)
    End Function


    ''' <summary>
    ''' Adds several permissions to one role. The array is forwarded as received, so empty-array
    ''' handling is up to Roles.AddPermissionsToRole.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddPermissionsToRole(ByRef token As AuthenticationToken, ByVal permissions As Security.RolePermission(), ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddPermissionsToRole(permissions, roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_AddPermissionToRoles(ByRef token As AuthenticationToken, ByVal permission As Security.RolePermission, ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddPermissionToRoles(permission, roleNames)
    End Function


    ''' <summary>
    ''' Applies the permissions array to the roleNames array in one call. How the two lists are
    ''' paired is decided by Roles.AddPermissionsToRoles.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_AddPermissionsToRoles(ByRef token As AuthenticationToken, ByVal permissions As Security.RolePermission(), ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.AddPermissionsToRoles(permissions, roleNames)
    End Function


    ''' <summary>
    ''' Removes one permission from one role. This and the next three methods mirror the four
    ''' add-permission methods in their single and array forms.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_RemovePermissionFromRole(ByRef token As AuthenticationToken, ByVal permission As Security.RolePermission, ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemovePermissionFromRole(permission, roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemovePermissionsFromRole(ByRef token As AuthenticationToken, ByVal permissions As Security.RolePermission(), ByVal roleName As String) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemovePermissionsFromRole(permissions, roleName)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemovePermissionFromRoles(ByRef token As AuthenticationToken, ByVal permission As Security.RolePermission, ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemovePermissionFromRoles(permission, roleNames)
    End Function


    <WebMethod()> _
    Public Function SecurityServices_RemovePermissionsFromRoles(ByRef token As AuthenticationToken, ByVal permissions As Security.RolePermission(), ByVal roleNames As String()) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RemovePermissionsFromRoles(permissions, roleNames)
    End Function


    ''' <summary>
    ''' Checks one permission for one user. On rejection it returns False, which a client cannot
    ''' tell apart from the user lacking the permission unless it reads TokenRejected.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_UserHasPermission(ByRef token As AuthenticationToken, ByVal userName As String, ByVal permission As Security.RolePermission) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.UserHasPermission(userName, permission)
    End Function


    ''' <summary>
    ''' ParamArray lets callers in the same process list permissions as separate arguments. Over
    ''' SOAP the parameter is an ordinary array, and it reaches Roles.UserHasPermissions as one
    ''' array, so the result for an empty list is set there.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_UserHasPermissions(ByRef token As AuthenticationToken, ByVal userName As String, ByVal ParamArray permissions() As Security.RolePermission) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.UserHasPermissions(userName, permissions)
    End Function


    ''' <summary>
    ''' Checks a role, not a user. The role name is passed straight through, so an unknown role name
    ''' is handled by Roles.RoleHasPermission.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_RoleHasPermission(ByRef token As AuthenticationToken, ByVal roleName As String, ByVal permission As Security.RolePermission) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return False
        End If
        Return SecurityServices.Roles.RoleHasPermission(roleName, permission)
    End Function


    ''' <summary>
    ''' Returns the user's permissions as an enum array, or Nothing when the token is refused.
    ''' </summary>
    <WebMethod()> _
    Public Function SecurityServices_GetPermissionsForUser(ByRef token As AuthenticationToken, ByVal userName As String) As Security.RolePermission()
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.SecurityServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return SecurityServices.Roles.GetPermissionsForUser(userName)
    End Function

#End Region

#Region " ShippingServices "

    ''' <summary>
    ''' The shipping region is gated by the ShippingServices permission, which is separate from the
    ''' permission for the role methods above, so a token may hold one without the other.
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_GetAllShippingMethods(ByRef token As AuthenticationToken) As DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            ' An empty DataSet is returned on rejection. A client bound to the result sees no rows
            ' and must read TokenRejected to tell a refused token from an empty list.
            Return New DataSet()
        End If
        ' The lookup result is reduced to its DataSet property because this web method is declared
        ' to return a DataSet.
        Return ShippingServices.GetAllShippingMethods.DataSet
    End Function

    ''' <summary>
    ''' Web method names must be unique within the service, so the country and country-plus-region
    ''' overloads of GetAllShippingMethods are exposed under separate names.
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_GetAllShippingMethodsByCountry(ByRef token As AuthenticationToken, ByVal countryCode As String) As DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return New DataSet()
        End If
        Return ShippingServices.GetAllShippingMethods(countryCode).DataSet
    End Function

    ''' <summary>
    ''' Narrows the lookup to one region of a country. The regionID is passed as is, with no range
    ''' check here.
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_GetAllShippingMethodsByCountryAndRegion(ByRef token As AuthenticationToken, ByVal countryCode As String, ByVal regionID As Integer) As DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return New DataSet()
        End If
        Return ShippingServices.GetAllShippingMethods(countryCode, regionID).DataSet
    End Function

    <WebMethod()> _
    Public Function ShippingServices_GetAvailableShippingMethodsForOrder(ByRef token As AuthenticationToken, ByRef o As Orders.Order) As Shipping.AvailableShippingMethod()
        Return Nothing
    End Function

    ''' <summary>
    ''' Both the order and the shipping method are ByRef, so any changes
    ''' ApplyAvailableShippingMethodToOrder makes to them are sent back to the client along with the
    ''' Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_ApplyAvailableShippingMethodToOrder(ByRef token As AuthenticationToken, ByRef o As Orders.Order, ByRef am As Shipping.AvailableShippingMethod) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            ' In a Boolean function, Return Nothing yields False, so a rejection looks like a
            ' failed apply unless TokenRejected is read.
            Return Nothing
        End If
        Return ShippingServices.ApplyAvailableShippingMethodToOrder(o, am)
    End Function

    ''' <summary>
    ''' Converts a ShippingMethodType value to its display name. On rejection it returns
    ''' String.Empty, which a client must not take as a real name.
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_GetShippingMethodTypeName(ByRef token As AuthenticationToken, ByVal s As Interfaces.ShippingMethodType) As String
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return String.Empty
        End If
        Return ShippingServices.GetShippingMethodTypeName(s)
    End Function

#Region " Packages "

    ''' <summary>
    ''' Returns Package object specified by packageID
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_Packages_GetPackageByID(ByRef token As AuthenticationToken, ByVal packageID As Integer) As Shipping.Package
        ' Nothing is returned on rejection, so a client must read TokenRejected before treating
        ' Nothing as a missing package.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return ShippingServices.Packages.GetPackageByID(packageID)
    End Function


    ''' <summary>
    ''' Returns an ArrayList of order items for a Package ID
    ''' </summary>
    ''' <param name="packageID">Integer primary key of Package object</param>
    ''' <returns>ArrayList of order items</returns>
    <WebMethod()> _
    Public Function ShippingServices_Packages_GetItemsForPackage(ByRef token As AuthenticationToken, ByVal packageID As Integer) As ArrayList
        ' Returns the package's order items as an untyped ArrayList, or Nothing when the token is
        ' refused.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return ShippingServices.Packages.GetItemsForPackage(packageID)
    End Function


    ''' <summary>
    ''' Adds package to OrderID
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_Packages_AddPackageToOrder(ByRef token As AuthenticationToken, ByVal orderID As Integer, ByRef p As Shipping.Package) As Boolean
        ' The package is ByRef, so whatever Packages.AddPackageToOrder sets on p is sent back to
        ' the client along with the result.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            ' As in the other Boolean methods of this region, Nothing becomes False here.
            Return Nothing
        End If
        Return ShippingServices.Packages.AddPackageToOrder(orderID, p)
    End Function


    ''' <summary>
    ''' Removes package from OrderID
    ''' </summary>
    <WebMethod()> _
    Public Function ShippingServices_Packages_RemovePackageFromOrder(ByRef token As AuthenticationToken, ByVal orderID As Integer, ByRef p As Shipping.Package) As Boolean
        ' Takes the whole package rather than an ID. Matching it against the order is left to
        ' Packages.RemovePackageFromOrder.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return ShippingServices.Packages.RemovePackageFromOrder(orderID, p)
    End Function


    ''' <summary>
    ''' Maintains the Package table.  Updates existing records.
    ''' </summary>
    ''' <param name="p">Package with line item updates</param>
    <WebMethod()> _
    Public Function ShippingServices_Packages_Update(ByRef token As AuthenticationToken, ByRef p As Shipping.Package) As Boolean
        ' Writes the package's current field values through Packages.Update. A rejected call
        ' changes nothing and returns False.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return ShippingServices.Packages.Update(p)
    End Function


    ''' <summary>
    ''' Deletes a Package
    ''' </summary>
    ''' <param name="packageID">Integer primary key of Package to delete</param>
    <WebMethod()> _
    Public Function ShippingServices_Packages_Delete(ByRef token As AuthenticationToken, ByVal packageID As Integer) As Boolean
        ' Deletes by primary key only. Whether the package's link to its order must be removed
        ' first is not checked here.
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return ShippingServices.Packages.Delete(packageID)
    End Function

    ''' <summary>
    ''' This is a Sub, so its only output is the ByRef package: whatever TotalPackageDimensions
    ''' changes on p is what the client receives. On rejection, p comes back as it was sent.
    ''' </summary>
    <WebMethod()> _
    Public Sub ShippingServices_Packages_TotalPackageDimensions(ByRef token As AuthenticationToken, ByRef p As Shipping.Package)
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return
        End If
        ShippingServices.Packages.TotalPackageDimensions(p)
    End Sub

    <WebMethod()> _
    Public Function ShippingServices_Packages_GetPackageShippingStatus(ByRef token As AuthenticationToken, ByRef p As Shipping.Package) As Shipping.PackageShippingStatus
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            ' ToShip is returned on rejection, but it is also a real status, so the client must
            ' check TokenRejected before trusting the value.
            Return Shipping.PackageShippingStatus.ToShip
        End If
        Return ShippingServices.Packages.GetPackageShippingStatus(p)
    End Function

    <WebMethod()> _
    Public Function ShippingServices_GenerateTrackingLink(ByRef token As AuthenticationToken, ByVal trackingNumber As String, ByVal shipBy As Interfaces.ShippingMethodType) As String
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ShippingServices) = False Then
            token.TokenRejected = True
            Return String.Empty
        End If
        ' Builds the tracking link from the tracking number and the carrier type. On rejection it
        ' returns String.Empty instead.
        Return ShippingServices.GenerateTrackingLink(trackingNumber, shipBy)
    End Function

#End Region

#End Region


    ''' <summary>
    ''' The tax methods are gated by the separate TaxServices permission. Like the shipping lists, a
    ''' rejected list call returns an empty DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function TaxServices_TaxClasses_ListTaxClasses(ByRef token As AuthenticationToken) As DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.TaxServices) = False Then
            token.TokenRejected = True
            Return New DataSet()
        End If
        Return TaxServices.TaxesClasses.ListTaxClasses().DataSet
    End Function

    ''' <summary>
    ''' Creates a tax class from its name and returns the new TaxClass object, or Nothing when the
    ''' token is refused. Handling of duplicate names is left to CreateNewTaxClass.
    ''' </summary>
    <WebMethod()> _
    Public Function TaxServices_TaxClasses_CreateNewTaxClass(ByRef token As AuthenticationToken, ByVal taxName As String) As Taxes.TaxClass
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.TaxServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return TaxServices.TaxesClasses.CreateNewTaxClass(taxName)
    End Function

    ''' <summary>
    ''' Deletes a tax class by integer ID. On rejection, Return Nothing in this Boolean function
    ''' gives False.
    ''' </summary>
    <WebMethod()> _
    Public Function TaxServices_TaxClasses_DeleteTaxClass(ByRef token As AuthenticationToken, ByVal id As Integer) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.TaxServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return TaxServices.TaxesClasses.DeleteTaxClass(id)
    End Function

    ''' <summary>
    ''' Lists taxes as a DataSet taken from the ListTaxes result. On rejection it returns an empty
    ''' one.
    ''' </summary>
    <WebMethod()> _
    Public Function TaxServices_ListTaxes(ByRef token As AuthenticationToken) As DataSet
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.TaxServices) = False Then
            token.TokenRejected = True
            Return New DataSet()
        End If
        Return TaxServices.ListTaxes().DataSet
    End Function

    ''' <summary>
    ''' Deletes one tax by ID. It returns the service's Boolean, or False when the token is refused.
    ''' </summary>
    <WebMethod()> _
    Public Function TaxServices_DeleteTax(ByRef token As AuthenticationToken, ByVal id As Integer) As Boolean
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.TaxServices) = False Then
            token.TokenRejected = True
            Return Nothing
        End If
        Return TaxServices.DeleteTax(id)
    End Function

End Class
