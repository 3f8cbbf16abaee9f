' Exposes catalog product, product-choice, choice-item, image and inventory operations as SOAP web
' methods, each a thin gate in front of one CatalogServices call. Every method first asks
' SecurityServices.WebServiceTokens whether the caller's token ID holds the
' ModifyCatalogNodesAndProducts permission, then either forwards its arguments unchanged and
' returns the service's result, or marks the token rejected and returns a fallback value. The only
' state shared across calls is the caller-supplied token, whose TokenRejected flag is the one
' reliable signal of refusal, because several fallbacks look like ordinary results.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports TorriTra.IXNOTRO.Core
Imports System.Data.SqlClient


Partial Class WebServices2
    Inherits System.Web.Services.WebService

	''' <summary>
	''' Both IDs go straight to the catalog service and its Boolean comes back as-is. A rejected
	''' token also yields False without calling the service, so a caller must read
	''' token.TokenRejected to tell a refused request from a failed removal.
	''' </summary>
	<WebMethod()>  _
	Public Function Catalog_Products_RemoveRelatedItemFromProduct(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal relatedProductID As String) As Boolean

		' The same permission, ModifyCatalogNodesAndProducts, gates every method in this class,
		' read-only lookups included. A token that lacks it therefore cannot even list related
		' items or choices.
		If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
			Return CatalogServices.Products.RemoveRelatedItemFromProduct(productID, relatedProductID)
		Else
			' token is passed ByRef, so on an ASMX service this flag is serialized back to the
			' caller in the response alongside the return value.
			token.TokenRejected = True
			Return False
		End If

	End Function

	''' <summary>
	''' Returns the DataSet that owns the table the service builds, not the table itself. By
	''' DataTable.DataSet semantics, this is Nothing if the table was never added to a set, and it
	''' carries any other tables that set holds.
	''' </summary>
	<WebMethod()>  _
	Public Function Catalog_Products_GetRelatedItems(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet
		
		If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetRelatedItems(productID).DataSet
		Else
			token.TokenRejected = True
			' On rejection an empty DataSet, with zero tables, is returned instead of Nothing.
			' Callers can then touch its Tables collection without a null check.
			Return New DataSet
		End If

	End Function

    ''' <summary>
    ''' Identical to Catalog_Products_GetRelatedItems except that ignoreInventory is forwarded to
    ''' the two-argument service overload. The one-argument method leaves that decision to whatever
    ''' the service does by default.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_GetRelatedItemsWithInventoryOption(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal ignoreInventory As Boolean) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetRelatedItems(productID, ignoreInventory).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' Follows the GetRelatedItems pattern for the service's NOT-related list: it unwraps through
    ''' .DataSet and falls back to an empty DataSet on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_GetNOTRelatedItems(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetNOTRelatedItems(productID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function


    ''' <summary>
    ''' The value comes back as the service's raw string for the given product and integer property
    ''' ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_GetPropertyValue(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal propertyID As Integer) As String
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetPropertyValue(productID, propertyID)
        Else
            token.TokenRejected = True
            ' String.Empty on rejection cannot be told apart from a property whose stored value is
            ' empty. TokenRejected is the only way to distinguish them.
            Return String.Empty
        End If

    End Function

    <WebMethod()> _
    Public Function Catalog_Products_GetAllPropertyValues(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetAllPropertyValues(productID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' The service's outcome is not inspected. True means only that the token passed and
    ''' SetPropertyValue returned without throwing; an exception from the service reaches the caller
    ''' as a SOAP fault instead.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_SetPropertyValue(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal propertyID As Integer, ByVal propertyValue As String) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            CatalogServices.Products.SetPropertyValue(productID, propertyID, propertyValue)
            Return True
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Like SetPropertyValue, this returns True whenever the token passes and the copy does not
    ''' throw. The products arrive as whole objects deserialized from the request, and ByVal keeps
    ''' any changes the service makes to them on the server.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyPropertiesToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            CatalogServices.Products.CopyPropertiesToProduct(sourceProduct, destinationProduct)
            Return True
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Unlike CopyPropertiesToProduct, this returns the service's own Boolean, so False here can
    ''' mean either refusal or a failed copy.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyCategoriesToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyCategoriesToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the service's Boolean directly. The source and destination are ByVal, so neither
    ''' object is echoed back to the caller.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyRelatedItemsToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyRelatedItemsToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same shape as the other Copy methods: a service Boolean on success, False on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyExtraImagesToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyExtraImagesToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same shape as the other Copy methods, delegating file copying for the two deserialized
    ''' products.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyFilesToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyFilesToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Both products are ByRef, unlike every other Copy method here. Whatever CopyChoicesToProduct
    ''' changes on either object is serialized back to the caller in the response.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CopyChoicesToProduct(ByRef token As Membership.AuthenticationToken, ByRef sourceProduct As Catalog.Product, ByRef destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyChoicesToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    <WebMethod()> _
    Public Function Catalog_Products_CopyVolumePricesToProduct(ByRef token As Membership.AuthenticationToken, ByVal sourceProduct As Catalog.Product, ByVal destinationProduct As Catalog.Product) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.CopyVolumePricesToProduct(sourceProduct, destinationProduct)
        Else
            token.TokenRejected = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' Unwraps the service's table through .DataSet, like the other list methods. Rejection returns
    ''' an empty DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_GetAdditionalImagesForProduct(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.GetAdditionalImagesForProduct(productID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' A Sub with the product ByRef: the caller gets the sorted product back through the parameter
    ''' rather than a return value. On rejection p is returned exactly as it was sent.
    ''' </summary>
    <WebMethod()> _
    Public Sub Catalog_Products_SortShippingSizes(ByRef token As Membership.AuthenticationToken, ByRef p As Catalog.Product)

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            CatalogServices.Products.SortShippingSizes(p)
        Else
            token.TokenRejected = True
        End If

    End Sub

    ''' <summary>
    ''' EvaluateInventoryStatus works on p in place, and ByRef carries the result back to the
    ''' caller. A rejected token leaves p untouched, so callers should check TokenRejected before
    ''' trusting its status.
    ''' </summary>
    <WebMethod()> _
    Public Sub Catalog_Products_EvaluateInventoryStatus(ByRef token As Membership.AuthenticationToken, ByRef p As Catalog.Product)
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            CatalogServices.Products.EvaluateInventoryStatus(p)
        Else
            token.TokenRejected = True
        End If

    End Sub

    ''' <summary>
    ''' pc is ByRef, so any fields the service fills in or alters on the choice travel back to the
    ''' caller with the Boolean result.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_AddProductChoice(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByRef pc As Catalog.ProductChoice) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.AddProductChoice(productID, pc)
        Else
            token.TokenRejected = True
            ' Return Nothing in a function declared As Boolean converts to False. Rejection
            ' therefore reads the same as the False returned by other Boolean methods here.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Attaches a choice by its integer ID instead of a full ProductChoice object. The result is
    ''' the service's Boolean, or False when rejected.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_AddProductChoiceByID(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.AddProductChoiceByID(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Forwards the product and choice IDs to the Products service; rejection again comes back as
    ''' False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_RemoveProductChoice(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.RemoveProductChoice(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Takes the same argument pair as Catalog_ProductChoices_MoveUp but calls
    ''' CatalogServices.Products, not CatalogServices.ProductChoices. A change to one path does not
    ''' affect the other.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_MoveProductChoiceUp(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.MoveProductChoiceUp(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The downward counterpart of Catalog_Products_MoveProductChoiceUp, also routed through
    ''' CatalogServices.Products.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_MoveProductChoiceDown(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.Products.MoveProductChoiceDown(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing on rejection, which reaches a SOAP client as a null object. Callers must
    ''' null-check the result as well as reading TokenRejected.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_GetProductChoice(ByRef token As Membership.AuthenticationToken, ByVal id As Integer) As Catalog.ProductChoice
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.GetProductChoice(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' pc is ByRef, so the object as the service leaves it after creation is sent back to the
    ''' caller.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_CreateNew(ByRef token As Membership.AuthenticationToken, ByRef pc As Catalog.ProductChoice) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.CreateNew(pc)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sends the whole choice object to the service and echoes it back through ByRef. Rejection
    ''' gives False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_Update(ByRef token As Membership.AuthenticationToken, ByRef pc As Catalog.ProductChoice) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.Update(pc)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Deletes by integer ID and returns the service's Boolean, or False on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_Delete(ByRef token As Membership.AuthenticationToken, ByVal id As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.Delete(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' GetAllShared takes no arguments and is called without parentheses. .DataSet then applies to
    ''' the table it returns.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_GetAllShared(ByRef token As Membership.AuthenticationToken) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.GetAllShared.DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' Returns a typed array of choices rather than a DataSet. On rejection the caller receives
    ''' Nothing, not an empty array.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_GetChoicesForProduct(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As Catalog.ProductChoice()

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.GetChoicesForProduct(productID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The service already returns a DataSet here, so unlike the AsDataTable methods there is no
    ''' .DataSet unwrap.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_GetChoicesForProductAsDataSet(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.GetChoicesForProductAsDataSet(productID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' Reorders through CatalogServices.ProductChoices with a String product ID and an Integer
    ''' choice ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_MoveUp(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.MoveUp(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The downward counterpart of Catalog_ProductChoices_MoveUp, with the same arguments and the
    ''' same False on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_MoveDown(ByRef token As Membership.AuthenticationToken, ByVal productID As String, ByVal productChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.MoveDown(productID, productChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Here the item ID is a String and the choice ID an Integer.
    ''' Catalog_ProductChoicesItems_MoveUp takes the same pair but goes through a different service
    ''' class.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_MoveItemUp(ByRef token As Membership.AuthenticationToken, ByVal itemID As String, ByVal choiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.MoveItemUp(itemID, choiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The downward counterpart of MoveItemUp; its result is the service's Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_MoveItemDown(ByRef token As Membership.AuthenticationToken, ByVal itemID As String, ByVal choiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.MoveItemDown(itemID, choiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Over SOAP the ParamArray arrives as an ordinary Integer array, while an in-process caller
    ''' may list IDs one by one. The array is forwarded whole, and an empty one is passed on
    ''' unchanged; the key itself is built by the service.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoices_GenerateInventoryKeyForItemIDs(ByRef token As Membership.AuthenticationToken, ByVal ParamArray ids() As Integer) As String
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.GenerateInventoryKeyForItemIDs(ids)
        Else
            token.TokenRejected = True
            ' Nothing here becomes a null string, unlike the String.Empty that
            ' Catalog_Products_GetPropertyValue returns on rejection.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Passes the new name and the source choice ID to ProductChoices.Clone and returns its
    ''' Boolean. The web method name is exposed to clients exactly as written.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChocies_Clone(ByRef token As Membership.AuthenticationToken, ByVal newName As String, ByVal sourceChoiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoices.Clone(newName, sourceChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Fetches one choice item by integer ID. Rejection returns Nothing, so callers must
    ''' null-check.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_GetProductChoiceItem(ByRef token As Membership.AuthenticationToken, ByVal id As Integer) As Catalog.ProductChoiceItem

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.GetProductChoiceItem(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' pci is ByRef, so the item as the service leaves it after creation is returned to the caller.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_CreateNew(ByRef token As Membership.AuthenticationToken, ByRef pci As Catalog.ProductChoiceItem) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.CreateNew(pci)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Updates the item and echoes it back through ByRef. Rejection gives False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_Update(ByRef token As Membership.AuthenticationToken, ByRef pci As Catalog.ProductChoiceItem) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.Update(pci)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Deletes an item by integer ID and returns the service's Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_Delete(ByRef token As Membership.AuthenticationToken, ByVal id As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.Delete(id)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The choice ID is a String here, while the item-reordering methods take it as an Integer. The
    ''' array result is Nothing on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_GetItemsForChoice(ByRef token As Membership.AuthenticationToken, ByVal ChoiceID As String) As Catalog.ProductChoiceItem()

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.GetItemsForChoice(ChoiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Calls the AsDataTable service method and returns that table's owning DataSet, so the same
    ''' Nothing-if-unowned rule as the other .DataSet unwraps applies.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_GetItemsForChoiceAsDataSet(ByRef token As Membership.AuthenticationToken, ByVal choiceID As String) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.GetItemsForChoiceAsDataTable(choiceID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' Moves an item within a choice, using a String item ID and an Integer choice ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_MoveUp(ByRef token As Membership.AuthenticationToken, ByVal id As String, ByVal choiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.MoveUp(id, choiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The downward counterpart of Catalog_ProductChoicesItems_MoveUp; rejection comes back as
    ''' False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductChoicesItems_MoveDown(ByRef token As Membership.AuthenticationToken, ByVal id As String, ByVal choiceID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductChoicesItems.MoveDown(id, choiceID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Looks up one product image by integer ID. A rejected token yields Nothing rather than an
    ''' empty image.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductImages_GetProductImage(ByRef token As Membership.AuthenticationToken, ByVal imageID As Integer) As Catalog.ProductImage

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductImages.GetProductImage(imageID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' pi is ByRef, so the image object as the service leaves it after creation is sent back to the
    ''' caller.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductImages_CreateNewProductImage(ByRef token As Membership.AuthenticationToken, ByRef pi As Catalog.ProductImage) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductImages.CreateNewProductImage(pi)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Updates the image and returns it through ByRef along with the service's Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductImages_Update(ByRef token As Membership.AuthenticationToken, ByRef pi As Catalog.ProductImage) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductImages.Update(pi)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Deletes an image by integer ID; rejection is reported as False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductImages_Delete(ByRef token As Membership.AuthenticationToken, ByVal imageID As Integer) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductImages.Delete(imageID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the product's inventory keys as a typed array, or Nothing on rejection rather than
    ''' an empty array.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_GetInventoryForProduct(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As Catalog.ProductInventoryKey()
        
        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductInventory.GetInventoryForProduct(productID)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Takes the inventory table from the AsDataTable service call and returns its owning DataSet.
    ''' An empty DataSet stands for rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_GetInventoryForProductAsDataSet(ByRef token As Membership.AuthenticationToken, ByVal productID As String) As DataSet

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductInventory.GetInventoryForProductAsDataTable(productID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If

    End Function

    ''' <summary>
    ''' pik is ByRef, so the inventory key as the service leaves it after creation travels back to
    ''' the caller with the Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_CreateNew(ByRef token As Membership.AuthenticationToken, ByRef pik As Catalog.ProductInventoryKey) As Boolean

        If SecurityServices.WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, Security.RolePermission.ModifyCatalogNodesAndProducts) = True Then
            Return CatalogServices.ProductInventory.CreateNew(pik)
        Else
            token.TokenRejected = True
            Return Nothing
        End If

    End Function

End Class
