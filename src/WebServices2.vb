' Exposes catalog file-download, address, affiliate, manufacturer, vendor, mailing-list and
' country operations as SOAP web methods, each handing its arguments straight to the matching
' CatalogServices, ContactServices or ContentServices call. Every method first asks
' WebServiceTokens whether the caller's token ID carries one fixed RolePermission: PRODUCT_UPDATE
' for the file methods, CONTACT_UPDATE for the address, affiliate, manufacturer, vendor and
' mailing-list methods, and SITE_CUSTOMIZE for the country methods. If the check fails, the method
' does no work, sets TokenRejected on the token and returns a fallback value. Because the token is
' passed ByRef, that flag travels back to the client in the SOAP response. No state is held
' between calls, so the methods can be called in any order.
Imports System
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.SecurityServices
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Security


Partial Class WebServices2
    Inherits System.Web.Services.WebService

#Region "content.files"

    ''' <summary>
    ''' Adds a time-limited, count-limited download to a product. availableminutes and maxdownloads
    ''' are passed through unchecked, so zero or negative values reach the catalog service as given.
    ''' A False result can mean either a rejected token or a failure inside the service; only
    ''' token.TokenRejected tells the two apart.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_AddNewFileDownload(ByRef token As AuthenticationToken, ByVal productID As String, ByVal availableminutes As Integer, ByVal maxdownloads As Integer, ByVal filename As String, ByVal title As String) As Boolean
        ' The permission check runs before anything else and decides the whole branch. If the
        ' caller sends no token at all, reading token.TokenID throws before any check is made.
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            Return CatalogServices.Files.AddNewFileDownload(productID, availableminutes, maxdownloads, filename, title)
        Else
            ' Setting the flag on the ByRef token is how rejection is reported, because ASMX sends
            ' ByRef parameters back to the caller in the response. Without this line, a rejected
            ' call would look the same as an ordinary False result.
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletion takes both the file ID and the product ID and passes them in that order. On
    ''' rejection nothing is deleted and False comes back with the token flagged.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_DeleteFileDownload(ByRef token As AuthenticationToken, ByVal fileID As String, ByVal productID As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            Return CatalogServices.Files.DeleteFileDownload(fileID, productID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Even this lookup needs PRODUCT_UPDATE, the same permission as the methods that change files.
    ''' On rejection the caller gets String.Empty, which it cannot tell apart from a file whose name
    ''' is empty unless it checks TokenRejected.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_GetFileName(ByRef token As AuthenticationToken, ByVal fileID As String) As String
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            Return CatalogServices.Files.GetFileName(fileID)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The caller supplies the download key itself; the method only forwards it with the file ID to
    ''' the catalog service. How the key is generated or checked is left to the catalog service.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_CreateDownloadKey(ByRef token As AuthenticationToken, ByVal downloadKey As String, ByVal fileID As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            Return CatalogServices.Files.CreateDownloadKey(downloadKey, fileID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lists the files tied to one download key, still gated by PRODUCT_UPDATE.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_GetFilesForDownloadKey(ByRef token As AuthenticationToken, ByVal downloadKey As String) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            ' The DataSet property of the service result is what is returned, so the client
            ' receives that DataSet rather than the object the service method produced.
            Return CatalogServices.Files.GetFilesForDownloadKey(downloadKey).DataSet
        Else
            token.TokenRejected = True
            ' On rejection the caller gets a new DataSet with no tables, not Nothing, so client
            ' code that reads Tables(0) must first check the table count or TokenRejected.
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Records one use of a download key for a file; any counting against maxdownloads is up to the
    ''' catalog service. It returns False unchanged on rejection, with the token flagged.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_RecordDownload(ByRef token As AuthenticationToken, ByVal downloadKey As String, ByVal fileID As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.PRODUCT_UPDATE)
        If success = True Then
            Return CatalogServices.Files.RecordDownload(downloadKey, fileID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

    'Address Services
    '-----------------------------
#Region "contact.addresses"

    ''' <summary>
    ''' The address is ByRef, so it is serialized back to the client along with the Boolean, and any
    ''' change made to it during validation reaches the caller. All address methods require
    ''' CONTACT_UPDATE, even though none of them is an update by name.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Addresses_Validate(ByRef token As AuthenticationToken, ByRef a As Address) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Addresses.Validate(a)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both addresses are ByVal, so any change made to destinationAddress during the call is not
    ''' sent back; the caller only learns the Boolean outcome.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Addresses_Copy(ByRef token As AuthenticationToken, ByVal sourceAddress As Address, ByVal destinationAddress As Address) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Addresses.Copy(sourceAddress, destinationAddress)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the address rendered by ContactServices.Addresses.ToHtmlString as a string. On
    ''' rejection it returns String.Empty, so an empty result alone does not prove the address was
    ''' blank.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Addresses_ToHtmlString(ByRef token As AuthenticationToken, ByRef a As Address) As String
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Addresses.ToHtmlString(a)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Same gate and fallback as the HTML form, but it calls ToSummaryString to get the short text
    ''' form.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Addresses_ToSummaryString(ByRef token As AuthenticationToken, ByRef a As Address) As String
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Addresses.ToSummaryString(a)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Both addresses are ByRef and therefore both go back to the client in the response. A
    ''' rejected token yields False, which reads the same as "not equal" unless TokenRejected is
    ''' checked.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Addresses_AreAddressesEqual(ByRef token As AuthenticationToken, ByRef a1 As Address, ByRef a2 As Address) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Addresses.AreAddressesEqual(a1, a2)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

    'Affiliate Services
#Region "contact.affiliates"

    ''' <summary>
    ''' Returns the affiliate object for the ID, or Nothing when the token is rejected. A Nothing
    ''' from the service itself looks the same to the caller.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_GetAffiliate(ByRef token As AuthenticationToken, ByVal affiliateID As Integer) As Affiliate
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.GetAffiliate(affiliateID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Despite the method name, the client receives the DataSet that the service result belongs to,
    ''' reached through its DataSet property.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_ToDataTable(ByRef token As AuthenticationToken) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.ToDataTable.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Deletes by integer ID under CONTACT_UPDATE. On rejection nothing is deleted and False is
    ''' returned with the token flagged.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_Delete(ByRef token As AuthenticationToken, ByVal affiliateID As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.Delete(affiliateID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function


    ''' <summary>
    ''' The affiliate is ByRef, so its state after the update is sent back to the client together
    ''' with the Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_Update(ByRef token As AuthenticationToken, ByRef a As Affiliate) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.Update(a)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the integer from CreateNew; -1 is the rejection value. For example, a token without
    ''' CONTACT_UPDATE gets -1 back with TokenRejected True, and nothing is created. A -1 from the
    ''' service itself is only told apart by the flag.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_CreateNew(ByRef token As AuthenticationToken, ByRef a As Affiliate) As Integer
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.CreateNew(a)
        Else
            token.TokenRejected = True
            Return -1
        End If
    End Function

    ''' <summary>
    ''' As a Sub, this method has no return value, so the TokenRejected flag on the returned token
    ''' is the caller's only sign that the referral was not recorded.
    ''' </summary>
    <WebMethod()> _
    Public Sub ContactServices_Affiliates_RecordReferral(ByRef token As AuthenticationToken, ByVal affiliateID As Integer)
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            ContactServices.Affiliates.RecordReferral(affiliateID)
        Else
            ' This is the only result a rejected caller sees, because the method returns nothing.
            token.TokenRejected = True
        End If
    End Sub

    ''' <summary>
    ''' The current affiliate ID is taken from the server-side call inside this web request, not
    ''' from any argument the caller sends. The method returns -1 on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_GetCurrentAffiliateID(ByRef token As AuthenticationToken) As Integer
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.GetCurrentAffiliateID
        Else
            token.TokenRejected = True
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the service's link text for the affiliate, or String.Empty when the token is
    ''' rejected.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_GetDefaultLink(ByRef token As AuthenticationToken, ByVal affiliateID As Integer) As String
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.GetDefaultLink(affiliateID)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Both dates are passed through unchanged, so any range handling, such as reversed or equal
    ''' dates, belongs to the service. The result is unwrapped to its DataSet like the other list
    ''' methods.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Affiliates_GetReferrals(ByRef token As AuthenticationToken, ByVal affiliateID As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Affiliates.GetReferrals(affiliateID, startDate, endDate).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

#End Region

    'Manufacturer Services
    '-----------------------------
#Region "contact.manufacturers"

    ''' <summary>
    ''' Lists all manufacturers as a DataSet. A rejected token gets an empty DataSet with no tables.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_ListManufacturers(ByRef token As AuthenticationToken) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.ListManufacturers.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Both range characters are forwarded as strings without checks on length or order.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_ListManufacturersAlphabetical(ByRef token As AuthenticationToken, ByVal startCharacter As String, ByVal endCharacter As String) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.ListManufacturersAlphabetical(startCharacter, endCharacter).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns the service's integer array. On rejection it returns Nothing rather than an empty
    ''' array, so the client must handle a null array before reading its length.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_ListManufacturersAlphabeticalCount(ByRef token As AuthenticationToken) As Integer()
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.ListManufacturersAlphabeticalCount
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets one manufacturer by ID; Nothing means either a rejected token or no object from the
    ''' service.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_GetManufacturer(ByRef token As AuthenticationToken, ByVal manufacturerID As Integer) As Manufacturer
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.GetManufacturer(manufacturerID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike affiliate creation, this returns a Boolean and not an ID. Because the manufacturer is
    ''' ByRef, any ID or other field set during creation comes back in the serialized object.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_CreateNew(ByRef token As AuthenticationToken, ByRef m As Manufacturer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.CreateNew(m)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The ByRef manufacturer is returned to the client after the update, together with the
    ''' Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_Update(ByRef token As AuthenticationToken, ByRef m As Manufacturer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.Update(m)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes by ID under CONTACT_UPDATE; False covers both rejection and a failed delete.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Manufacturers_Delete(ByRef token As AuthenticationToken, ByVal manufacturerID As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Manufacturers.Delete(manufacturerID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

    'Vendor Services
    '-----------------------------
#Region "contact.vendors"

    ''' <summary>
    ''' The vendor methods mirror the manufacturer methods one for one, with the same permission and
    ''' the same fallback values.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_ListVendors(ByRef token As AuthenticationToken) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.ListVendors.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Both range characters are passed straight to ListVendorsAlphabetical.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_ListVendorsAlphabetical(ByRef token As AuthenticationToken, ByVal startCharacter As String, ByVal endCharacter As String) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.ListVendorsAlphabetical(startCharacter, endCharacter).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing on rejection, like the manufacturer count method, so callers must handle a
    ''' null array.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_ListVendorsAlphabeticalCount(ByRef token As AuthenticationToken) As Integer()
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.ListVendorsAlphabeticalCount
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets one vendor by ID, or Nothing on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_GetVendor(ByRef token As AuthenticationToken, ByVal vendorID As Integer) As Vendor
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.GetVendor(vendorID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The vendor is ByRef, so fields set during creation are serialized back to the caller.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_CreateNew(ByRef token As AuthenticationToken, ByRef v As Vendor) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.CreateNew(v)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The vendor is ByRef, and its state after the update travels back with the result.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_Update(ByRef token As AuthenticationToken, ByRef v As Vendor) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.Update(v)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes by vendor ID. A False result needs a TokenRejected check to tell rejection from a
    ''' failed delete.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_Vendors_Delete(ByRef token As AuthenticationToken, ByVal vendorID As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.Vendors.Delete(vendorID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

    'Mailing List Services
    '-----------------------------
#Region "contact.mailinglists"

    ''' <summary>
    ''' Returns every mailing list as a DataSet. Even listing needs CONTACT_UPDATE.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_GetLists(ByRef token As AuthenticationToken) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.GetLists.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Same gate and empty-DataSet fallback as GetLists, but it calls GetPublicLists.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_GetPublicLists(ByRef token As AuthenticationToken) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.GetPublicLists.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' listID is a String here while the other list methods take an Integer; the value goes to the
    ''' service as the caller sent it.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_GetListInfo(ByRef token As AuthenticationToken, ByVal listID As String) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.GetListInfo(listID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' isPrivate is an Integer, not a Boolean, and is passed as is, so what nonzero values mean is
    ''' up to the service. The method returns only success, not the new list's ID.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_CreateNewList(ByRef token As AuthenticationToken, ByVal name As String, ByVal isPrivate As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.CreateNewList(name, isPrivate)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Renames the list and sets its privacy in one call; both values are forwarded unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_UpdateList(ByRef token As AuthenticationToken, ByVal listID As Integer, ByVal newName As String, ByVal isPrivate As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.UpdateList(listID, newName, isPrivate)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes the list by integer ID. A rejected token leaves the list untouched and returns
    ''' False.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_DeleteList(ByRef token As AuthenticationToken, ByVal listID As Integer) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.DeleteList(listID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the DataSet of the list's members, or an empty DataSet with no tables on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_GetMembers(ByRef token As AuthenticationToken, ByVal listID As Integer) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.GetMembers(listID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Calls GetNonMembers for the list ID; like the other list methods, it returns the result's
    ''' DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_GetNonMembers(ByRef token As AuthenticationToken, ByVal listID As Integer) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.GetNonMembers(listID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The email address is forwarded without format checks. Whether a duplicate add returns False
    ''' is decided by the service.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_AddMember(ByRef token As AuthenticationToken, ByVal listID As Integer, ByVal emailAddress As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.AddMember(listID, emailAddress)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same pattern as AddMember: list ID and email address go straight through, and False covers
    ''' rejection too.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_RemoveMember(ByRef token As AuthenticationToken, ByVal listID As Integer, ByVal emailAddress As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.RemoveMember(listID, emailAddress)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' False here can mean "not a member" or "token rejected"; callers must check TokenRejected
    ''' before taking it as non-membership.
    ''' </summary>
    <WebMethod()> _
    Public Function ContactServices_MailingLists_CheckMemberShip(ByRef token As AuthenticationToken, ByVal listID As Integer, ByVal emailAddress As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CONTACT_UPDATE)
        If (success = True) Then
            Return ContactServices.MailingLists.CheckMemberShip(listID, emailAddress)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

    'Country Services
    '-----------------------------
#Region "content.countries"

    ''' <summary>
    ''' Country methods are gated by SITE_CUSTOMIZE instead of CONTACT_UPDATE. A token holding only
    ''' contact permissions is rejected here and gets Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_GetByCode(ByRef token As AuthenticationToken, ByVal code As String) As Country
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.GetByCode(code)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The country is ByRef, so it is sent back to the client after the update along with the
    ''' Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_Update(ByRef token As AuthenticationToken, ByRef c As Country) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.Update(c)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creation takes the whole country object ByRef and reports only success or failure.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_CreateNew(ByRef token As AuthenticationToken, ByRef c As Country) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.CreateNew(c)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Regions are looked up by country code string and returned through the result's DataSet;
    ''' rejection yields an empty DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_GetRegionsForCountry(ByRef token As AuthenticationToken, ByVal countryCode As String) As DataSet
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.GetRegionsForCountry(countryCode).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Both the region and the country are ByRef, so both objects are serialized back to the caller
    ''' after the call.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_AddRegionToCountry(ByRef token As AuthenticationToken, ByRef r As Region, ByRef c As Country) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.AddRegionToCountry(r, c)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' regionID is a String here, passed unchanged to DeleteRegion.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_DeleteRegion(ByRef token As AuthenticationToken, ByVal regionID As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.DeleteRegion(regionID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a country by its code. What happens to that country's regions is decided by
    ''' ContentServices.Countries.DeleteCountry.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_DeleteCountry(ByRef token As AuthenticationToken, ByVal code As String) As Boolean
        Dim success As Boolean = WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.SITE_CUSTOMIZE)
        If (success = True) Then
            Return ContentServices.Countries.DeleteCountry(code)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

End Class
