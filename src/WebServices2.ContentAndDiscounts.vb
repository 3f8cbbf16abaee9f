' Exposes content, data-transfer and discounting operations as ASP.NET SOAP web methods in a
' partial class. Every method follows the same path: it asks SecurityServices.WebServiceTokens
' whether the token's TokenID holds one role permission, and only if so passes its arguments
' unchanged to the matching static call in ContentServices, DataTransferServices or
' DiscountingServices. When the check fails, the method sets TokenRejected on the token and
' returns a fixed value instead: an empty DataSet, String.Empty, -1, False or Nothing. Because the
' token is ByRef, SOAP sends its changed state back to the client. No state is kept between calls,
' so the methods can be called in any order.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports TorriTra.IXNOTRO.Core

Partial Public Class WebServices2
    Inherits System.Web.Services.WebService

#Region " class ContentServices "

#Region " class Countries "

    ''' <summary>
    ''' Returns the DataSet that owns the table from GetAllCountries, not the table itself, and
    ''' getInactive is passed through unchanged. Country data is gated by ManageDiscountsAndSales,
    ''' the same permission the discount methods use, so a token without that permission cannot read
    ''' countries through this method.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_GetAllCountries(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal getInactive As Boolean) As DataSet
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Countries.GetAllCountries(getInactive).DataSet
        Else
            ' This flag is the only reliable rejection signal: an empty DataSet is returned here,
            ' and that looks the same as a query that found no rows, so a client must read
            ' token.TokenRejected to tell the two apart.
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The country code is passed through without any checks, and the ISO code comes back as a
    ''' plain string.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Countries_GetISOCode(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal countryCode As String) As String
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Countries.GetISOCode(countryCode)
        Else
            token.TokenRejected = True
            ' String.Empty marks a rejection, so a client has to check token.TokenRejected to tell
            ' it apart from any empty string GetISOCode may return by itself.
            Return String.Empty
        End If
    End Function

#End Region

#Region " class Policies "

    ''' <summary>
    ''' Looks up policies by their PolicyTypes value and, as in the country lookup, returns the
    ''' DataSet that contains the result table.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_GetByType(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes) As DataSet
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.GetByType(policyType).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Returns only the description text for a policy type. It pairs with
    ''' UpdateDescriptionOnlyByType, which writes that same text back by type.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_GetDescriptionOnlyByType(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes) As String
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.GetDescriptionOnlyByType(policyType)
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Creates a policy and returns the Integer from Policies.CreateNew. Name, description, type
    ''' and sort order all pass through without validation.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_CreateNew(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal name As String, ByVal description As String, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes, ByVal sortOrder As Integer) As Integer
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.CreateNew(name, description, policyType, sortOrder)
        Else
            token.TokenRejected = True
            ' -1 is returned on rejection. What CreateNew returns on its own failure is not
            ' decided here, so a client that gets -1 should confirm the cause with
            ' token.TokenRejected rather than trust the number alone.
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Deletes by Integer ID. False can mean either a rejection or whatever failure Delete reports;
    ''' only the token flag separates them.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_Delete(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal ID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.Delete(ID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Here the id arrives as a String, while Delete and Update take an Integer, so any conversion
    ''' of the id happens inside Policies.GetByID.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_GetByID(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As String) As DataSet
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.GetByID(id).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Only name and description go to Update. The policy type and sort order cannot be changed
    ''' through this method; sort order changes go through MoveUp and MoveDown.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_Update(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As Integer, ByVal name As String, ByVal description As String) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.Update(id, name, description)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Selects the policy by its type instead of by id and replaces only its description. It is the
    ''' write side of GetDescriptionOnlyByType.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_UpdateDescriptionOnlyByType(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes, ByVal description As String) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.UpdateDescriptionOnlyByType(policyType, description)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes both the String id and the policy type to MoveUp. MoveDown takes the same two
    ''' arguments, so a client can reorder in either direction with the same inputs.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_MoveUp(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As String, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.MoveUp(id, policyType)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Mirror of the MoveUp wrapper. The Boolean result and the rejection handling are the same.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_Policies_MoveDown(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As String, ByVal policyType As TorriTra.IXNOTRO.Core.Content.PolicyTypes) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.Policies.MoveDown(id, policyType)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#Region " class HomepageBlocks "

    ''' <summary>
    ''' The block is ByRef, so SOAP returns its value after CreateNew along with the Boolean. Any
    ''' change CreateNew makes to the object reaches the client this way.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_CreateNew(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef b As TorriTra.IXNOTRO.Core.Content.HomepageBlock) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.CreateNew(b)
        Else
            token.TokenRejected = True
            ' On rejection CreateNew is never called, so the block goes back to the client exactly
            ' as it was sent.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a homepage block by Integer ID, with the same False-or-flag result rules as the
    ''' other delete methods.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_Delete(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal ID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.Delete(ID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a HomepageBlock object directly rather than a DataSet. Nothing is sent back on
    ''' rejection, so a client must handle a null result.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_GetByID(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As String) As Content.HomepageBlock
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.GetByID(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The column number comes in as a String here, while MoveUp and MoveDown take it as an
    ''' Integer. Rejection yields Nothing rather than an empty array, which a client iterating the
    ''' result must check for first.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_GetByColumn(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal columnNumber As String) As Content.HomepageBlock()
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.GetByColumn(columnNumber)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' As with CreateNew, the block is ByRef, so the client receives its state after Update runs.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_Update(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef b As TorriTra.IXNOTRO.Core.Content.HomepageBlock) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.Update(b)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Pairs a String block id with an Integer column number, and both go to MoveUp so the block
    ''' can be reordered within that column.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_MoveUp(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal blockID As String, ByVal columnNumber As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.MoveUp(blockID, columnNumber)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Takes the same arguments as MoveUp and moves the block the other way. Rejection returns
    ''' False without touching the order.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_MoveDown(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal blockID As String, ByVal columnNumber As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.MoveDown(blockID, columnNumber)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds an item to a block, with the target block given as a separate Integer. The item is
    ''' ByRef, so its post-call state goes back to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlocks_AddItemToBlock(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef bi As TorriTra.IXNOTRO.Core.Content.HomepageBlockItem, ByVal blockID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlocks.AddItemToBlock(bi, blockID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#Region " class HomepageBlockItems "

    ''' <summary>
    ''' Creates a block item without a separate block id, unlike AddItemToBlock. Whatever links the
    ''' item to a block must already be inside the object passed in.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_CreateNew(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef b As TorriTra.IXNOTRO.Core.Content.HomepageBlockItem) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.CreateNew(b)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a single block item by Integer ID. Rejection returns False.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_Delete(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal ID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.Delete(ID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Item lookup takes a String id and returns the object itself. Nothing is returned on
    ''' rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_GetByID(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As String) As Content.HomepageBlockItem
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.GetByID(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Lists the items of one block by its String id. A rejected call returns Nothing, not an empty
    ''' array.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_GetForBlock(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal blockID As String) As Content.HomepageBlockItem()
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.GetForBlock(blockID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The item is ByRef, so the values held after HomepageBlockItems.Update are serialized back to
    ''' the caller.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_Update(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef b As TorriTra.IXNOTRO.Core.Content.HomepageBlockItem) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.Update(b)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reorders an item within the block given by blockID. The item id is a String and the block id
    ''' an Integer, matching the block-level move methods.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_MoveUp(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal itemID As String, ByVal blockID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.MoveUp(itemID, blockID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counterpart of the item MoveUp wrapper, with the same arguments and the same result
    ''' handling.
    ''' </summary>
    <WebMethod()> _
    Public Function ContentServices_HomepageBlockItems_MoveDown(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal itemID As String, ByVal blockID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return ContentServices.HomepageBlockItems.MoveDown(itemID, blockID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#End Region

#Region "class DataTransferServices "

    ''' <summary>
    ''' The data-transfer methods check Import_ExportOrderInventoryProduct instead of
    ''' ManageDiscountsAndSales. A token accepted by the content and discount methods can therefore
    ''' be rejected here, and the reverse can also happen.
    ''' </summary>
    <WebMethod()> _
    Public Function DataTransferServices_ExportXML(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal req As DataTransfer.XMLExportRequest) As String
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.Import_ExportOrderInventoryProduct) Then
            ' The request object goes through unchanged, and the exported XML comes back as one
            ' string.
            Return DataTransferServices.ExportXML(req)
        Else
            token.TokenRejected = True
            ' An empty string means rejection. A client must not treat it as a valid export with
            ' no data unless token.TokenRejected is False.
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Imports from a request object and reports success as a Boolean. A rejected call returns
    ''' False before any import is attempted.
    ''' </summary>
    <WebMethod()> _
    Public Function DataTransferServices_ImportXML(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal req As DataTransfer.XMLImportRequest) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.Import_ExportOrderInventoryProduct) Then
            Return DataTransferServices.ImportXML(req)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#Region " class InventoryXML "

    ''' <summary>
    ''' Takes no arguments besides the token. The whole inventory export is produced by InventoryXML
    ''' as one string.
    ''' </summary>
    <WebMethod()> _
    Public Function DataTransferServices_ExportInventoryXML(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As String
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.Import_ExportOrderInventoryProduct) Then
            Return DataTransferServices.InventoryXML.ExportInventoryXML()
        Else
            token.TokenRejected = True
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The raw XML text goes straight to ImportInventoryXML, and no parsing or validation happens
    ''' in this method.
    ''' </summary>
    <WebMethod()> _
    Public Function DataTransferServices_ImportInventoryXML(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal xml As String) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.Import_ExportOrderInventoryProduct) Then
            Return DataTransferServices.InventoryXML.ImportInventoryXML(xml)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#End Region

#Region " class DiscountingServices "

#Region " class PricingLevels "

    ''' <summary>
    ''' Returns every pricing level as an array. Rejection yields Nothing rather than an empty
    ''' array.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_PricingLevels_GetAll(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As Discounting.PricingLevel()
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.PricingLevels.GetAll()
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The whole array is handed to Update in one call and is ByRef, so its post-call contents
    ''' return to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_PricingLevels_Update(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef levels As TorriTra.IXNOTRO.Core.Discounting.PricingLevel()) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.PricingLevels.Update(levels)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' This is a Sub, so its only outputs are the ByRef level, product and token that SOAP sends
    ''' back. A client sees the applied pricing only in the returned product.
    ''' </summary>
    <WebMethod()> _
    Public Sub DiscountingServices_PricingLevels_ApplyPricingLevelToProduct(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef level As Discounting.PricingLevel, ByRef p As Catalog.Product)
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            DiscountingServices.PricingLevels.ApplyPricingLevelToProduct(level, p)
        Else
            ' Nothing is applied on rejection, so the level and product come back exactly as sent
            ' and the flag is the only change.
            token.TokenRejected = True
        End If
    End Sub

#End Region

#Region " class Sales "

    ''' <summary>
    ''' Lists all sales as objects. A rejected call returns Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_ListSales(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As TorriTra.IXNOTRO.Core.Discounting.Sale()
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.ListSales()
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the DataSet that owns the table from Sales.ToDataTable, rather than the table
    ''' itself.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_ToDataTable(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As DataSet
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.ToDataTable.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' These parameters have no ByVal keyword, which in VB.NET still means by value. All six values
    ''' go straight to CreateNewSale, which returns the new Sale.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_CreateNewSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, saleType As TorriTra.IXNOTRO.Core.Discounting.SaleType, discountType As TorriTra.IXNOTRO.Core.Discounting.SaleDiscountType, allowSaleBelowCost As Boolean, amount As Decimal, startDate As Date, endDate As Date) As TorriTra.IXNOTRO.Core.Discounting.Sale
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.CreateNewSale(saleType, discountType, allowSaleBelowCost, amount, startDate, endDate)
        Else
            token.TokenRejected = True
            ' A rejected call returns Nothing in place of a Sale, so a client must check for null
            ' before using the result.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike CreateNewSale, this method takes a Sale the client has already built, ByRef, and
    ''' returns a Boolean. Any change CreateNew makes to the sale is sent back with the result.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_CreateNew(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef s As TorriTra.IXNOTRO.Core.Discounting.Sale) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.CreateNew(s)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sends the whole Sale to Update. As a ByRef parameter, its state after the call returns to
    ''' the client.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_Update(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef s As TorriTra.IXNOTRO.Core.Discounting.Sale) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.Update(s)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes a sale by Integer id. Rejection returns False without calling DeleteSale.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_DeleteSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.DeleteSale(saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Links one product, by String id, to the sale with the given Integer id.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_AddProductToSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal productID As String, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.AddProductToSale(productID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' The plural form passes the whole productID array in a single AddProductsToSale call and
    ''' returns one Boolean for the batch.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_AddProductsToSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal productID() As String, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.AddProductsToSale(productID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes one product from a sale. It takes the same arguments as AddProductToSale.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_RemoveProductFromSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal productID As String, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.RemoveProductFromSale(productID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes a batch of products in one call, and one Boolean covers the whole array.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_RemoveProductsFromSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal productID() As String, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.RemoveProductsFromSale(productID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Categories are identified by Integer ids, unlike products, which use Strings.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_AddCategoryToSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal categoryID As Integer, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.AddCategoryToSale(categoryID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Passes the whole category id array in one call to AddCategoriesToSale.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_AddCategoriesToSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal categoryID() As Integer, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.AddCategoriesToSale(categoryID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes one category from a sale, with the same arguments as AddCategoryToSale.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_RemoveCategoryFromSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal categoryID As Integer, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.RemoveCategoryFromSale(categoryID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes a batch of categories, and one Boolean reports the result for the whole array.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Sales_RemoveCategoriesFromSale(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal categoryID() As Integer, ByVal saleID As Integer) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Sales.RemoveCategoriesFromSale(categoryID, saleID)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#Region " class Discounts "

    ''' <summary>
    ''' Looks up a discount by coupon code, which is passed through unchanged. A rejected call
    ''' returns Nothing, so a client must also treat a null result as a possible rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Discounts_GetDiscountForCoupon(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal couponCode As String) As TorriTra.IXNOTRO.Core.Discounting.Discount
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Discounts.GetDiscountForCoupon(couponCode)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Looks up a discount by Integer id and returns the object. Nothing is returned on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Discounts_GetByID(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByVal id As Integer) As TorriTra.IXNOTRO.Core.Discounting.Discount
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Discounts.GetByID(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Lists every discount as an array. A rejected call returns Nothing, not an empty array.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Discounts_ListDiscounts(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As TorriTra.IXNOTRO.Core.Discounting.Discount()
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Discounts.ListDiscounts()
        Else
            token.TokenRejected = True
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' As with Sales.ToDataTable, returns the DataSet that contains the discount table.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Discounts_ToDataTable(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken) As DataSet
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Discounts.ToDataTable.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The discount is ByRef, so SOAP returns its state after CreateNew along with the Boolean
    ''' result.
    ''' </summary>
    <WebMethod()> _
    Public Function DiscountingServices_Discounts_CreateNew(ByRef token As TorriTra.IXNOTRO.Core.Membership.AuthenticationToken, ByRef d As TorriTra.IXNOTRO.Core.Discounting.Discount) As Boolean
        'Security check, then call function
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, TorriTra.IXNOTRO.Core.Security.RolePermission.ManageDiscountsAndSales) Then
            Return DiscountingServices.Discounts.CreateNew(d)
        Else
            token.TokenRejected = True
            Return False
        End If
    End Function

#End Region

#End Region

End Class
