' Exposes catalog inventory, review, volume-discount, category and download operations from the
' core library as ASMX SOAP web methods on the partial WebServices2 class. Each method follows the
' same path: it asks WebServiceTokens whether the caller's token ID carries the DoAll permission,
' and only then forwards its arguments unchanged to the matching CatalogServices call and returns
' that result. When the check fails, the method sets TokenRejected on the ByRef token, which goes
' back to the client, and returns a fallback. That fallback is an empty DataSet, String.Empty or
' -1, or the type's default value (False for Boolean, Nothing for objects) where that branch has
' no Return. No state is kept between calls, and each method repeats the check on its own.
Imports System.Web.Services
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.SecurityServices
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Membership

Partial Class WebServices2
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Takes the inventory row as four separate fields instead of a ProductInventoryKey object, so
    ''' a SOAP client need not build that type. qty and sku reach ProductInventory.CreateNew exactly
    ''' as sent, with no range check here, so a qty of 0 or a negative value is left for the core to
    ''' accept or refuse.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_CreateNewByFields(ByRef token As AuthenticationToken, ByVal productID As String, ByVal inventoryKey As String, ByVal qty As Int32, ByVal sku As String) _
    As Boolean
        ' Only token.TokenID is read for the permission check; no other field of the
        ' AuthenticationToken takes part in the decision.
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.CreateNew(productID, inventoryKey, qty, sku)
        Else
            ' Because token is ByRef, ASMX sends the changed token back in the SOAP response. This
            ' branch has no Return, so the Boolean result is False, the same value as a failed
            ' create, and callers must read TokenRejected to tell the two apart.
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Object form of the update. pik is ByRef, so whatever state ProductInventory.Update leaves on
    ''' it is serialized back to the client along with the Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_Update(ByRef token As AuthenticationToken, ByRef pik As TorriTra.IXNOTRO.Core.Catalog.ProductInventoryKey) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.Update(pik)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Field-based counterpart of Catalog_ProductInventory_Update. It picks the core Update
    ''' overload that takes productID, inventoryKey, qty and sku, in the same order as
    ''' CreateNewByFields above.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_UpdateByFields(ByRef token As AuthenticationToken, ByVal productID As String, ByVal inventoryKey As String, ByVal qty As Int32, ByVal sku As String) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.Update(productID, inventoryKey, qty, sku)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Takes only a productID and no inventoryKey, so the scope of the delete is decided entirely
    ''' by ProductInventory.DeleteForProduct.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_DeleteForProduct(ByRef token As AuthenticationToken, ByVal productID As String) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.DeleteForProduct(productID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' recipientEmail is forwarded without any format check. Whether the report was built and sent
    ''' is known to the client only through the core's Boolean result.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_EmailLowStockReport(ByRef token As AuthenticationToken, ByVal recipientEmail As String) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.EmailLowStockReport(recipientEmail)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' adjustment is passed through signed and unchanged; for example, -3 reaches
    ''' AdjustProductInventory as -3. This wrapper neither clamps the value nor checks the stock
    ''' level that results.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_AdjustProductInventory(ByRef token As AuthenticationToken, ByVal productID As String, ByVal adjustment As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.AdjustProductInventory(productID, adjustment)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Same as the product-level adjustment, but with an inventoryKey as well. The argument order
    ''' productID, inventoryKey, adjustment matches the core call exactly.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_AdjustProductKeyInventory(ByRef token As AuthenticationToken, ByVal productID As String, ByVal inventoryKey As String, ByVal adjustment As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.AdjustProductKeyInventory(productID, inventoryKey, adjustment)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Maps to ProductInventory.SetProductInventoryTo, a different name from the web method's,
    ''' which matters when tracing the call. qty is forwarded as sent.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductInventory_SetInventoryTo(ByRef token As AuthenticationToken, ByVal productID As String, ByVal qty As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductInventory.SetProductInventoryTo(productID, qty)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Returns the review found by ProductReviews.GetReview. On rejection no Return runs, so the
    ''' caller receives Nothing instead of a ProductReview.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_GetReview(ByRef token As AuthenticationToken, ByVal reviewID As Int32) _
    As ProductReview
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.GetReview(reviewID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' review is ByRef, so any values CreateNew sets on the object travel back to the client
    ''' together with the Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_CreateNew(ByRef token As AuthenticationToken, ByRef review As ProductReview) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.CreateNew(review)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Update receives the whole ProductReview. This wrapper forwards the object as the client sent
    ''' it and merges nothing with stored data.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_Update(ByRef token As AuthenticationToken, ByRef review As ProductReview) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.Update(review)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' reviewID is declared ByRef, so it is returned to the client in the response even though this
    ''' method only passes it on. karmaModifier, for instance 1 or -1, goes to UpdateKarma
    ''' unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_UpdateKarma(ByRef token As AuthenticationToken, ByRef reviewID As Int32, ByVal karmaModifier As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.UpdateKarma(reviewID, karmaModifier)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Approval is its own call keyed by reviewID alone, separate from Update, so no review body is
    ''' sent.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_ApproveReview(ByRef token As AuthenticationToken, ByVal reviewID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.ApproveReview(reviewID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The Boolean comes straight from ProductReviews.Delete, and a rejected token also yields
    ''' False.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_Delete(ByRef token As AuthenticationToken, ByVal reviewID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.Delete(reviewID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' showNotApproved is forwarded as-is to ProductReviews.GetForProduct, which alone decides how
    ''' that flag filters the rows.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_GetForProduct(ByRef token As AuthenticationToken, ByVal productID As String, ByVal showNotApproved As Boolean) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.GetForProduct(productID, showNotApproved)
        Else
            token.TokenRejected = True
            ' List methods return an empty DataSet on rejection, not Nothing, so a client can bind
            ' the result without a null check. Only TokenRejected tells it apart from a product
            ' that has no reviews.
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Same shape as GetForProduct, but keyed by an Int32 userID instead of a string productID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_GetForUser(ByRef token As AuthenticationToken, ByVal userID As Int32, ByVal showNotApproved As Boolean) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.GetForUser(userID, showNotApproved)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Takes no filter beyond the token. The core result is returned directly, without the .DataSet
    ''' step used by several category lists.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductReviews_GetNotApprovedReviews(ByRef token As AuthenticationToken) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductReviews.GetNotApprovedReviews()
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' qty and price are forwarded with no checks, so a zero qty or a negative price reaches
    ''' ProductVolumeDiscounts.CreateNew unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductVolumeDiscounts_CreateNew(ByRef token As AuthenticationToken, ByVal productID As String, ByVal qty As Int32, ByVal price As Decimal) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductVolumeDiscounts.CreateNew(productID, qty, price)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The row's id comes first, followed by productID, qty and price, which is the same order the
    ''' core Update takes them in.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductVolumeDiscounts_Update(ByRef token As AuthenticationToken, ByVal id As Int32, ByVal productID As String, ByVal qty As Int32, ByVal price As Decimal) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductVolumeDiscounts.Update(id, productID, qty, price)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Delete needs only the row id, not the productID used when the row was created.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductVolumeDiscounts_Delete(ByRef token As AuthenticationToken, ByVal id As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductVolumeDiscounts.Delete(id)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The core's DataSet for the product is returned directly, with no .DataSet step.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductVolumeDiscounts_GetForProduct(ByRef token As AuthenticationToken, ByVal productID As String) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductVolumeDiscounts.GetForProduct(productID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' qty comes before productID here, the reverse of the other volume-discount methods. The core
    ''' call keeps that order, so clients that pass arguments by position must match it.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductVolumeDiscounts_GetByQtyForProduct(ByRef token As AuthenticationToken, ByVal qty As Int32, ByVal productID As String) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.ProductVolumeDiscounts.GetByQtyForProduct(qty, productID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' useCustomMode and openInNewWindow are Int32 values, not Booleans, and are forwarded
    ''' unchanged. The tag text is built entirely by Categories.GenerateCategoryLinkTag.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GenerateCategoryLinkTag(ByRef token As AuthenticationToken, ByVal categoryID As Int32, ByVal categoryName As String, ByVal useCustomMode As Int32, ByVal customURL As String, ByVal openInNewWindow As Int32) _
    As String
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GenerateCategoryLinkTag(categoryID, categoryName, useCustomMode, customURL, openInNewWindow)
        Else
            token.TokenRejected = True
            ' Returns String.Empty rather than Nothing, so a caller gets an empty tag that it can
            ' insert without a null check.
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns the Category built by CreateNewCategory(name, parentID) instead of a success flag.
    ''' On rejection the result is Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_CreateNewCategoryByFields(ByRef token As AuthenticationToken, ByVal name As String, ByVal parentID As Int32) _
    As Category
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.CreateNewCategory(name, parentID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The object-based create reports only success. requestCategory is ByRef, so any fields the
    ''' core sets on it come back to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_CreateNewCategory(ByRef token As AuthenticationToken, ByRef requestCategory As Category) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.CreateNewCategory(requestCategory)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' On rejection the result is False, the same value as a name that does not exist under
    ''' parentID, so TokenRejected is the only way to tell those two cases apart.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_CategoryNameAlreadyExists(ByRef token As AuthenticationToken, ByVal categoryName As String, ByVal parentID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.CategoryNameAlreadyExists(categoryName, parentID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Returns the DataSet property of what ListAllCategories gives back, not that object itself.
    ''' The same .DataSet step appears for the tree, child-category, product and download lists.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_ListAllCategories(ByRef token As AuthenticationToken) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListAllCategories().DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' parentID is forwarded to ListChildCategories, and the result goes through the same .DataSet
    ''' step.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_ListChildCategories(ByRef token As AuthenticationToken, ByVal parentID As Int32) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(parentID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' The core's ListNeighborCategories result is returned as-is, without the .DataSet step used
    ''' by the neighbouring list methods.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_ListNeighborCategories(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListNeighborCategories(categoryID)
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' On rejection a fresh empty DataSet is built in a local variable, which gives the same result
    ''' as Return New DataSet elsewhere.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetFullCategoryTree(ByRef token As AuthenticationToken) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetFullCategoryTree().DataSet
        Else
            token.TokenRejected = True
            Dim ds As New DataSet
            Return ds
        End If
    End Function

    ''' <summary>
    ''' A rejected call returns Nothing, so clients must check for null or read TokenRejected before
    ''' using the Category.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetCategory(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As Category
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(categoryID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' ID-based delete. Catalog_Category_DeleteCategory reaches another overload of the same core
    ''' method by passing a Category instead.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_DeleteCategoryByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.DeleteCategory(categoryID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Takes no ID and no confirmation flag. In this method the token check is the only condition
    ''' before DeleteAllCategoriesFromSite runs.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_DeleteAllCategoriesFromSite(ByRef token As AuthenticationToken) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.DeleteAllCategoriesFromSite()
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The Category is taken ByVal, unlike the move and several GetProducts methods, so changes the
    ''' core makes to it are not returned to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_DeleteCategory(ByRef token As AuthenticationToken, ByVal c As Category) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.DeleteCategory(c)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' MoveCategoryUp and MoveCategoryDown each come in an ID form and a Category form, and both
    ''' forms call overloads of the same core method.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_MoveCategoryUpByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryUp(categoryID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' The Category is ByRef here, so the object as MoveCategoryUp leaves it is serialized back to
    ''' the caller along with the Boolean.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_MoveCategoryUp(ByRef token As AuthenticationToken, ByRef c As Category) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryUp(c)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' ID form of the downward move, forwarding categoryID to MoveCategoryDown.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_MoveCategoryDownByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryDown(categoryID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Category form of the downward move; it is ByRef like the upward one, so the object comes
    ''' back to the client.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_MoveCategoryDown(ByRef token As AuthenticationToken, ByRef c As Category) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryDown(c)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' On rejection this returns -1, which the caller can tell apart from a real count of 0.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetItemCountByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As Int32
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetItemCount(categoryID)
        Else
            token.TokenRejected = True
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Category form of GetItemCount, taken ByVal like DeleteCategory. Rejection also yields -1.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetItemCount(ByRef token As AuthenticationToken, ByVal c As Category) _
    As Int32
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetItemCount(c)
        Else
            token.TokenRejected = True
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Unpaged product list from the GetProducts(Category) overload, exposed through its .DataSet
    ''' property.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProducts(ByRef token As AuthenticationToken, ByRef c As Category) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProducts(c).DataSet
        Else
            token.TokenRejected = True
            Dim ds As New DataSet
            Return ds
        End If
    End Function

    ''' <summary>
    ''' Same listing as Catalog_Category_GetProducts, keyed by categoryID through the Int32
    ''' overload.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProducts(categoryID).DataSet
        Else
            token.TokenRejected = True
            Dim ds As New DataSet
            Return ds
        End If
    End Function

    ''' <summary>
    ''' pageNumber and sortType go to the four-argument GetProducts overload. outTotalItems is
    ''' ByRef, so the value the core writes into it returns to the client; on rejection it goes back
    ''' unchanged from what the caller sent.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsByPage(ByRef token As AuthenticationToken, ByRef c As Category, ByVal pageNumber As Int32, ByRef outTotalItems As Int32, ByVal sortType As CategorySortOrder) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProducts(c, pageNumber, outTotalItems, sortType).DataSet
        Else
            token.TokenRejected = True
            Dim ds As New DataSet
            Return ds
        End If
    End Function

    ''' <summary>
    ''' Calls GetProductsIgnoreInventory, a separate core method from GetProducts, and how inventory
    ''' affects each listing is decided there.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsIgnoreInventory(ByRef token As AuthenticationToken, ByRef c As Category) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProductsIgnoreInventory(c).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' ID form of GetProductsIgnoreInventory, with the same empty DataSet on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsIgnoreInventoryByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProductsIgnoreInventory(categoryID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' Category form of GetProductsNotManuallySelected; the ByID method below does the same with an
    ''' Int32 categoryID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsNotManuallySelected(ByRef token As AuthenticationToken, ByRef c As Category) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProductsNotManuallySelected(c).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' ID form of the not-manually-selected listing.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_GetProductsNotManuallySelectedByID(ByRef token As AuthenticationToken, ByVal categoryID As Int32) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProductsNotManuallySelected(categoryID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

    ''' <summary>
    ''' categoryID comes first and productID is a string, the same types used for products
    ''' throughout these methods.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_AddProductToCategory(ByRef token As AuthenticationToken, ByVal categoryID As Int32, ByVal productID As String) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.AddProductToCategory(categoryID, productID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Uses the same argument order as AddProductToCategory, with categoryID first.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_RemoveProductFromCategory(ByRef token As AuthenticationToken, ByVal categoryID As Int32, ByVal productID As String) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.RemoveProductFromCategory(categoryID, productID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' All three arguments are Int32 values passed in the order oldParentID, newParentID,
    ''' startingCategoryID. A swapped order would not be caught by type checking, so clients that
    ''' pass arguments by position must keep it.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Category_ChangeParentIDs(ByRef token As AuthenticationToken, ByVal oldParentID As Int32, ByVal newParentID As Int32, ByVal startingCategoryID As Int32) _
    As Boolean
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Categories.ChangeParentIDs(oldParentID, newParentID, startingCategoryID)
        Else
            token.TokenRejected = True
        End If
    End Function

    ''' <summary>
    ''' Lists downloads through Files rather than Categories, behind the same DoAll check, and
    ''' applies the .DataSet step to the core result.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductFiles_GetDownloadsForProduct(ByRef token As AuthenticationToken, ByVal productID As String) _
    As DataSet
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.DoAll) Then
            Return TorriTra.IXNOTRO.Core.CatalogServices.Files.GetDownloadsForProduct(productID).DataSet
        Else
            token.TokenRejected = True
            Return New DataSet
        End If
    End Function

End Class
