' Exposes catalog maintenance as SOAP web methods: product properties and their choices, product
' types and the properties attached to them, and products with their categories and related items.
' Every web method follows one pattern. It first asks WebServiceTokens whether the caller's token
' carries the CatalogFull permission, and only then passes its arguments to ProductProperties,
' ProductTypes or Products and returns their result unchanged. On rejection it sets TokenRejected
' on the ByRef token, which travels back to the client in the SOAP response, and returns a default
' value for the method's return type. The class keeps no state between calls apart from the
' designer's component container.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.Configuration
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Modules.Catalog
Imports TorriTra.IXNOTRO.Core.Origin
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.SecurityServices

<WebService(Namespace:="http://www.storevendor.example/bvc2004/schemas/2004/11/01/WebServices2")> _
Partial Public Class WebServices2
    Inherits System.Web.Services.WebService

#Region " Component Designer generated code "

    ''' <summary>
    ''' Runs the designer setup so the components container exists by the time Dispose may need to
    ''' release it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
    ''' <summary>
    ''' Releases the designer's container only on an explicit dispose (disposing True). When called
    ''' during finalization, managed components are left alone.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            ' Guards against a container that was never created, so Dispose cannot fail on
            ' Nothing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base dispose runs last and runs on both the disposing and the finalizing path.
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' ASMX can serialize a DataSet directly, so the DataSet property of the listing result is what
    ''' goes back over the wire.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductProperties_ListProductProperties(ByRef token As AuthenticationToken) As System.Data.DataSet

        ' The token is checked before any catalog work. Read-only lookups like this list need the
        ' same CatalogFull permission as the write methods.
        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            ' Because token is ByRef, this flag is returned to the SOAP client along with the
            ' result. The flag, not the return value, is how a caller tells a rejection apart from
            ' a genuinely empty answer.
            token.TokenRejected = True
            ' An empty DataSet rather than Nothing keeps the response shaped like a successful
            ' call that found no rows.
            Return New DataSet
        End If

        Return ProductProperties.ListProductProperties.DataSet
    End Function

    ''' <summary>
    ''' SOAP operations need distinct names, so the two create methods are exposed under different
    ''' names. Both reach overloads of ProductProperties.CreateNewProductProperty, this one taking
    ''' only a ProductPropertyType.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductProperties_CreateNewProductPropertyByName(ByRef token As AuthenticationToken, ByVal newType As ProductPropertyType) As Integer

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            ' -1 is the rejection value for Integer results. TokenRejected remains the dependable
            ' sign of rejection.
            Return -1
        End If

        Return (ProductProperties.CreateNewProductProperty(newType))
    End Function
    ''' <summary>
    ''' p is ByRef, so any change CreateNewProductProperty makes to the object is serialized back to
    ''' the caller as well as the returned property.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductProperties_CreateNewProductProperty(ByRef token As AuthenticationToken, ByRef p As ProductProperty) As ProductProperty

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            ' Nothing is the rejection value for object results, so clients must handle a null
            ' ProductProperty.
            Return Nothing
        End If

        Return ProductProperties.CreateNewProductProperty(p)
    End Function

    ''' <summary>
    ''' Fetches one property by its integer ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_GetProperty(ByRef token As AuthenticationToken, ByVal propertyID As Integer) As ProductProperty

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        ' For an unknown ID, the caller receives exactly what GetProperty yields, with no extra
        ' checks here.
        Return ProductProperties.GetProperty(propertyID)
    End Function
    ''' <summary>
    ''' Lets a client test whether a property name is already taken before creating or renaming one.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_PropertyNameExists(ByRef token As AuthenticationToken, ByVal requestedName As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            ' A False caused by rejection looks the same as "name not found" unless the caller
            ' also reads TokenRejected.
            Return False
        End If

        Return ProductProperties.PropertyNameExists(requestedName)
    End Function
    ''' <summary>
    ''' p is ByVal here, unlike in the create methods, so changes the update makes to the object are
    ''' not sent back. Only the Boolean reaches the client.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_UpdateProperty(ByRef token As AuthenticationToken, ByVal p As ProductProperty) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.UpdateProperty(p)
    End Function
    ''' <summary>
    ''' Deletes by passing the whole ProductProperty object. The by-ID method below reaches a
    ''' different DeleteProperty overload.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_DeleteProperty(ByRef token As AuthenticationToken, ByVal p As ProductProperty) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.DeleteProperty(p)
    End Function
    ''' <summary>
    ''' Same deletion keyed by an integer ID, for callers that hold only the ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_DeletePropertyByID(ByRef token As AuthenticationToken, ByVal propertyID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.DeleteProperty(propertyID)
    End Function
    ''' <summary>
    ''' Copies an existing property and returns the Integer from CopyProductProperty. On rejection
    ''' it returns -1 instead.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_CopyProductProperty(ByRef token As AuthenticationToken, ByVal propertyID As Integer) As Integer

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return -1
        End If

        Return ProductProperties.CopyProductProperty(propertyID)
    End Function
    ''' <summary>
    ''' Converts a ProductPropertyType to its display text. A rejected call returns String.Empty,
    ''' which could pass for a blank label unless TokenRejected is checked.
    ''' </summary>
    <WebMethod()> _
Public Function Catalog_ProductProperties_TranslateProductPropertyTypeCodeToString(ByRef token As AuthenticationToken, ByVal typeCode As ProductPropertyType) As String

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return String.Empty
        End If

        Return ProductProperties.TranslateProductPropertyTypeCodeToString(typeCode)
    End Function


    ''' <summary>
    ''' Choices for a property identified by ID. As with the other list methods, the DataSet
    ''' property of the GetChoices result is what the client receives.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductProperties_GetChoicesByID(ByRef token As AuthenticationToken, ByVal propertyID As Integer) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return ProductProperties.GetChoices(propertyID).DataSet
    End Function
    ''' <summary>
    ''' Same choices query given the full ProductProperty object. Because p is ByRef, the object is
    ''' also serialized back after the call.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductProperties_GetChoices(ByRef token As AuthenticationToken, ByRef p As ProductProperty) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return ProductProperties.GetChoices(p).DataSet
    End Function
    ''' <summary>
    ''' Adds a named choice to the property with the given ID. The object-based variant follows.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_AddChoiceByID(ByRef token As AuthenticationToken, ByVal propertyID As Integer, ByVal choiceName As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.AddChoice(propertyID, choiceName)
    End Function
    ''' <summary>
    ''' Object-based AddChoice. p is ByRef, so any change made to it during the call reaches the
    ''' client.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_AddChoice(ByRef token As AuthenticationToken, ByRef p As ProductProperty, ByVal choiceName As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.AddChoice(p, choiceName)
    End Function
    ''' <summary>
    ''' Deletes a choice by its own ID alone. Unlike the move methods below, no property ID is
    ''' passed.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_DeleteChoice(ByRef token As AuthenticationToken, ByVal choiceID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.DeleteChoice(choiceID)
    End Function
    ''' <summary>
    ''' Reordering passes both the property ID and the choice ID to MoveChoiceUp and returns its
    ''' Boolean unchanged.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_MoveChoiceUp(ByRef token As AuthenticationToken, ByVal propertyID As Integer, ByVal choiceID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.MoveChoiceUp(propertyID, choiceID)
    End Function
    ''' <summary>
    ''' Counterpart of MoveChoiceUp with the same two IDs. False may mean rejection or a refused
    ''' move, so TokenRejected decides which.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductProperties_MoveChoiceDown(ByRef token As AuthenticationToken, ByVal propertyID As Integer, ByVal choiceID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductProperties.MoveChoiceDown(propertyID, choiceID)
    End Function

    ''' <summary>
    ''' Start of the product type operations. They use the same CatalogFull gate and delegate to
    ''' ProductTypes.
    ''' </summary>
    <WebMethod()> _
Public Function Catalog_ProductTypes_GetProductType(ByRef token As AuthenticationToken, ByVal typeID As Integer) As ProductType

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        ' Whatever GetProductType returns for the ID is passed straight through. Nothing from a
        ' rejection can only be told apart via TokenRejected.
        Return ProductTypes.GetProductType(typeID)
    End Function
    ''' <summary>
    ''' Lists all product types, returned as the DataSet of the ListProductTypes result.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_ListProductTypes(ByRef token As AuthenticationToken) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return ProductTypes.ListProductTypes.DataSet
    End Function
    ''' <summary>
    ''' Creates a product type from a name alone and returns the new ProductType, or Nothing on
    ''' rejection.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_CreateNewProductTypeByName(ByRef token As AuthenticationToken, ByVal newTypeName As String) As ProductType

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return ProductTypes.CreateNewProductType(newTypeName)
    End Function
    ''' <summary>
    ''' pt is ByVal, so only the returned ProductType, not pt itself, carries the created state back
    ''' to the client.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_CreateNewProductType(ByRef token As AuthenticationToken, ByVal pt As ProductType) As ProductType

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return ProductTypes.CreateNewProductType(pt)
    End Function
    ''' <summary>
    ''' Name check for product types, mirroring PropertyNameExists above.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_ProductTypeNameExists(ByRef token As AuthenticationToken, ByVal requestedName As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.ProductTypeNameExists(requestedName)
    End Function
    ''' <summary>
    ''' Saves changes to an existing type. pt is ByVal, so only the Boolean result returns.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_UpdateProductType(ByRef token As AuthenticationToken, ByVal pt As ProductType) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.UpdateProductType(pt)
    End Function
    ''' <summary>
    ''' Deletes a product type by its integer ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_DeleteProductType(ByRef token As AuthenticationToken, ByVal id As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.DeleteProductType(id)
    End Function
    ''' <summary>
    ''' Turns a product type ID into its display string. On rejection it returns String.Empty.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_TranslateProductTypeIDToString(ByRef token As AuthenticationToken, ByVal productTypeID As Integer) As String

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return String.Empty
        End If

        Return ProductTypes.TranslateProductTypeIDToString(productTypeID)
    End Function
    ''' <summary>
    ''' Reports whether any products use the type. A rejected call also returns False, so callers
    ''' must check TokenRejected before treating the type as unused.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_ProductTypeHasProducts(ByRef token As AuthenticationToken, ByVal productTypeID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.ProductTypeHasProducts(productTypeID)
    End Function
    ''' <summary>
    ''' Returns the attached properties as an array. Rejection gives Nothing rather than an empty
    ''' array, so clients need a null check.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_GetCurrentProperties(ByRef token As AuthenticationToken, ByVal productTypeID As Integer) As ProductProperty()

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return ProductTypes.GetCurrentProperties(productTypeID)
    End Function
    ''' <summary>
    ''' Tabular counterpart of the array method above, sent as the DataSet of the
    ''' GetCurrentPropertiesAsDataTable result.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_GetCurrentPropertiesAsDataSet(ByRef token As AuthenticationToken, ByVal productTypeID As Integer) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return ProductTypes.GetCurrentPropertiesAsDataTable(productTypeID).DataSet
    End Function
    ''' <summary>
    ''' Returns the DataSet of GetAvailableProperties for the given type ID.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_GetAvailableProperties(ByRef token As AuthenticationToken, ByVal productTypeID As Integer) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return ProductTypes.GetAvailableProperties(productTypeID).DataSet
    End Function
    ''' <summary>
    ''' Links a property to a product type by their two integer IDs.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_AddProperty(ByRef token As AuthenticationToken, ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.AddProperty(productTypeID, propertyID)
    End Function
    ''' <summary>
    ''' Unlinks the property from the type using the same pair of IDs as AddProperty.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_ProductTypes_RemoveProperty(ByRef token As AuthenticationToken, ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.RemoveProperty(productTypeID, propertyID)
    End Function
    ''' <summary>
    ''' Moves a property earlier in the type's ordering, keyed by type ID and property ID.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_MovePropertyUp(ByRef token As AuthenticationToken, ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.MovePropertyUp(productTypeID, propertyID)
    End Function

    ''' <summary>
    ''' Moves the property later in the ordering. The Boolean from ProductTypes is returned as is.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_ProductTypes_MovePropertyDown(ByRef token As AuthenticationToken, ByVal productTypeID As Integer, ByVal propertyID As Integer) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return ProductTypes.MovePropertyDown(productTypeID, propertyID)
    End Function

    ''' <summary>
    ''' Start of the product operations. Product and category IDs are strings here, while product
    ''' type IDs stay integers.
    ''' </summary>
    <WebMethod()> _
         Public Function Catalog_Products_ListAllProducts(ByRef token As AuthenticationToken) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return Products.ListAllProducts.DataSet
    End Function
    ''' <summary>
    ''' Creates a product from an integer type ID and a string product ID, returning the new Product
    ''' or Nothing on rejection.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CreateNewProductByFields(ByRef token As AuthenticationToken, ByVal newTypeID As Integer, ByVal productID As String) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.CreateNewProduct(newTypeID, productID)
    End Function
    ''' <summary>
    ''' Object-based create. p is ByRef, so any changes CreateNewProduct makes to it are returned
    ''' along with the result.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_Products_CreateNewProduct(ByRef token As AuthenticationToken, ByRef p As Product) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.CreateNewProduct(p)
    End Function
    ''' <summary>
    ''' ignoreCache is passed straight to GetProductHeavy, so the caller controls cache use per
    ''' request.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_GetProductHeavy(ByRef token As AuthenticationToken, ByVal productID As String, ByVal ignoreCache As Boolean) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.GetProductHeavy(productID, ignoreCache)
    End Function
    ''' <summary>
    ''' Same cache flag, but routed to GetProduct rather than GetProductHeavy.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_Products_GetProductWithCacheOption(ByRef token As AuthenticationToken, ByVal productID As String, ByVal ignoreCache As Boolean) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.GetProduct(productID, ignoreCache)
    End Function
    ''' <summary>
    ''' Calls GetProduct without a cache flag, leaving that choice to the one-argument overload in
    ''' Products.
    ''' </summary>
    <WebMethod()> _
   Public Function Catalog_Products_GetProduct(ByRef token As AuthenticationToken, ByVal productID As String) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.GetProduct(productID)
    End Function
    ''' <summary>
    ''' Clones by string IDs: id names the source product and newID the copy.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_CloneByID(ByRef token As AuthenticationToken, ByVal id As String, ByVal newID As String) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.Clone(id, newID)
    End Function
    ''' <summary>
    ''' Clones from a Product object sent by the client rather than one looked up by ID.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_Clone(ByRef token As AuthenticationToken, ByVal sourceProduct As Product, ByVal newID As String) As Product

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return Nothing
        End If

        Return Products.Clone(sourceProduct, newID)
    End Function
    ''' <summary>
    ''' p is ByRef, so the Product as it stands after Update is serialized back with the Boolean.
    ''' </summary>
    <WebMethod()> _
Public Function Catalog_Products_Update(ByRef token As AuthenticationToken, ByRef p As Product) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return Products.Update(p)
    End Function
    ''' <summary>
    ''' Deletes the product with the given string ID and returns the Boolean from Products.Delete.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_Delete(ByRef token As AuthenticationToken, ByVal productID As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return Products.Delete(productID)
    End Function
    ''' <summary>
    ''' Categories linked to the product, returned as the DataSet of the GetCategories result.
    ''' </summary>
    <WebMethod()> _
     Public Function Catalog_Products_GetCategories(ByRef token As AuthenticationToken, ByVal productID As String) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return Products.GetCategories(productID).DataSet
    End Function
    ''' <summary>
    ''' Returns the DataSet of the GetNOTCategories result for the same product ID.
    ''' </summary>
    <WebMethod()> _
       Public Function Catalog_Products_GetNOTCategories(ByRef token As AuthenticationToken, ByVal productID As String) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return Products.GetNOTCategories(productID).DataSet
    End Function
    ''' <summary>
    ''' Links a category to a product. Both IDs are strings.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_AddCategoryToProduct(ByRef token As AuthenticationToken, ByVal productID As String, ByVal categoryID As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return Products.AddCategoryToProduct(productID, categoryID)
    End Function
    ''' <summary>
    ''' Reverses AddCategoryToProduct using the same pair of IDs.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_RemoveCategoryFromProduct(ByRef token As AuthenticationToken, ByVal productID As String, ByVal categoryID As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return (Products.RemoveCategoryFromProduct(productID, categoryID))
    End Function
    ''' <summary>
    ''' Keyword search with a caller-chosen result limit and sort order. The fourth argument to
    ''' FindProductsByKeyword is fixed at True and cannot be changed by clients.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_FindProductsByKeyword(ByRef token As AuthenticationToken, ByVal keyword As String, ByVal maxResults As Integer, ByVal sortOrder As CategorySortOrder) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return Products.FindProductsByKeyword(keyword, maxResults, sortOrder, True).DataSet
    End Function
    ''' <summary>
    ''' Lists products of one type in the requested sort order, as a DataSet.
    ''' </summary>
    <WebMethod()> _
    Public Function Catalog_Products_FindProductsByType(ByRef token As AuthenticationToken, ByVal productTypeID As Integer, ByVal sortOrder As CategorySortOrder) As System.Data.DataSet

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return New DataSet
        End If

        Return Products.FindProductsByType(productTypeID, sortOrder).DataSet
    End Function
    ''' <summary>
    ''' Links a second product to the first as a related item, both by string ID, and returns the
    ''' Boolean from Products.
    ''' </summary>
    <WebMethod()> _
Public Function Catalog_Products_AddRelatedItemToProduct(ByRef token As AuthenticationToken, ByVal productID As String, ByVal relatedProductID As String) As Boolean

        If WebServiceTokens.IsWebServiceTokenValidForPermission(token.TokenID, RolePermission.CatalogFull) = False Then
            token.TokenRejected = True
            Return False
        End If

        Return Products.AddRelatedItemToProduct(productID, relatedProductID)
    End Function

End Class
