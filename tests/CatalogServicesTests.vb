Imports System.Xml

''' <summary>
''' The catalog groups of WebServices2 as a SOAP client uses them, against the running store: per
''' group one call that reads and one that writes, undone before the test ends. The test's product
''' is "CS-1"; its categories, types and properties are named "CS test ...", and all are removed.
''' </summary>
Public Class CatalogServicesTests
    Implements IDisposable

    ''' <summary>
    ''' Every test uses this one product ID, and its rows are removed before and after each test.
    ''' </summary>
    Private Const ProductID As String = "CS-1"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test logs in and gets its own token.
    ''' </summary>
    Private ReadOnly token As String = Soap.Login()

    ''' <summary>
    ''' xUnit runs the constructor before each test and Dispose after it, so CleanUp runs at both
    ''' ends, and a run stopped mid-test is cleared by the next one.
    ''' </summary>
    Public Sub New()
        CleanUp()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
    End Sub

    ''' <summary>
    ''' The product is deleted through the service without checking the result, so the call also
    ''' serves when CS-1 does not exist.
    ''' </summary>
    Private Sub CleanUp()
        ' Deleting the product takes what hangs on it: files, images, stock, prices, reviews, choices.
        Soap.Call("Catalog_Products_Delete", token, "productID", ProductID)
        ' Rows are matched by the "CS test" name prefix, and property-to-type links are removed
        ' before the properties they point at.
        Sql("DELETE FROM bvc_Category WHERE Name LIKE 'CS test%'")
        Sql("DELETE FROM bvc_ProductType WHERE ProductTypeName LIKE 'CS test%'")
        Sql("DELETE x FROM bvc_ProductTypeXProductProperty x JOIN bvc_ProductProperty p ON p.ID = x.PropertyID WHERE p.PropertyName LIKE 'CS test%'")
        Sql("DELETE FROM bvc_ProductProperty WHERE PropertyName LIKE 'CS test%'")
    End Sub

    Private Shared Sub Sql(ByVal statement As String)
        TestSite.Execute(TestSite.StoreConnection, statement)
    End Sub

    ''' <summary>
    ''' Returns the count as text, so the tests compare it with "0".
    ''' </summary>
    Private Shared Function Count(ByVal table As String, ByVal where As String) As String
        Return TestSite.Scalar(TestSite.StoreConnection, "SELECT COUNT(*) FROM " & table & " WHERE " & where)
    End Function

    ''' <summary>Calls the method with the test's token; the answer, which must not be a fault.</summary>
    Private Function Send(ByVal method As String, ByVal ParamArray nameValues() As Object) As XmlDocument
        ' Fails the test on a SOAP fault or a rejected token before any caller reads the answer.
        Dim doc As XmlDocument = Soap.Call(method, token, nameValues)
        Assert.Null(Soap.Value(doc, "faultstring"))
        Assert.False(Soap.TokenRejected(doc))
        Return doc
    End Function

    ''' <summary>The method's return value as text.</summary>
    Private Function Result(ByVal method As String, ByVal ParamArray nameValues() As Object) As String
        Return Soap.Result(Send(method, nameValues), method)
    End Function

    ''' <summary>Text of the child element of the first element named parent.</summary>
    Private Shared Function Field(ByVal doc As XmlDocument, ByVal parent As String, ByVal name As String) As String
        ' local-name() ignores the SOAP and service namespaces. If no element matches,
        ' SelectSingleNode returns Nothing and reading InnerText throws, which fails the test.
        Return doc.SelectSingleNode("//*[local-name()='" & parent & "']/*[local-name()='" & name & "']").InnerText
    End Function

    Private Sub NewProduct()
        ' Creates CS-1 with product type 1 and checks that the returned product carries that ID.
        Assert.Equal(ProductID, Field(Send("Catalog_Products_CreateNewProductByFields", "newTypeID", 1, "productID", ProductID), "Catalog_Products_CreateNewProductByFieldsResult", "ID"))
    End Sub

    <Fact>
    Public Sub ProductsAreCreatedUpdatedFoundAndDeleted()
        NewProduct()
        ' The product is passed as a raw XML fragment holding only the fields this test sets.
        Assert.Equal("true", Result("Catalog_Products_Update", "p", New Soap.Raw("<ID>CS-1</ID><ProductName>CS test shoe</ProductName><SitePrice>12.5</SitePrice><ProductTypeID>1</ProductTypeID>")))
        Assert.Equal("CS test shoe", Soap.Value(Send("Catalog_Products_GetProduct", "productID", ProductID), "ProductName"))
        Assert.Contains("CS test shoe", Result("Catalog_Products_FindProductsByKeyword", "keyword", "CS test shoe", "maxResults", 5, "sortOrder", "ProductName"))
        Assert.Equal("true", Result("Catalog_Products_Delete", "productID", ProductID))
        ' Reading the table directly confirms that the delete which reported true also removed the
        ' row.
        Assert.Equal("0", Count("bvc_Product", "ID = 'CS-1'"))
    End Sub

    <Fact>
    Public Sub CategoriesTakeProductsAndDeletingOneDropsItsLinks()
        NewProduct()
        ' A parentID of 0 places the new category at the top level.
        Dim id As String = Field(Send("Catalog_Category_CreateNewCategoryByFields", "name", "CS test category", "parentID", 0), "Catalog_Category_CreateNewCategoryByFieldsResult", "ID")
        Assert.Equal("true", Result("Catalog_Category_AddProductToCategory", "categoryID", id, "productID", ProductID))
        Assert.Contains(ProductID, Result("Catalog_Category_GetProductsIgnoreInventoryByID", "categoryID", id))
        Assert.Equal("true", Result("Catalog_Category_DeleteCategoryByID", "categoryID", id))
        ' Deleting the category leaves no link rows for CS-1.
        Assert.Equal("0", Count("bvc_ProductXCategory", "ProductID = 'CS-1'"))
    End Sub

    <Fact>
    Public Sub ProductTypesCarryTheirProperties()
        ' The property and the type are created on their own and then linked. Deleting the type
        ' first and the property after must leave no link row for the property.
        Dim propertyID As String = Field(Send("Catalog_ProductProperties_CreateNewProductProperty", "p", New Soap.Raw("<PropertyName>CS test author</PropertyName><DisplayName>Author</DisplayName><TypeCode>ShortText</TypeCode>")), "Catalog_ProductProperties_CreateNewProductPropertyResult", "ID")
        Dim typeID As String = Field(Send("Catalog_ProductTypes_CreateNewProductTypeByName", "newTypeName", "CS test books"), "Catalog_ProductTypes_CreateNewProductTypeByNameResult", "ID")
        Assert.Equal("true", Result("Catalog_ProductTypes_AddProperty", "productTypeID", typeID, "propertyID", propertyID))
        Assert.Equal("CS test author", Soap.Value(Send("Catalog_ProductTypes_GetCurrentProperties", "productTypeID", typeID), "PropertyName"))
        Assert.Equal("true", Result("Catalog_ProductTypes_DeleteProductType", "id", typeID))
        Assert.Equal("true", Result("Catalog_ProductProperties_DeletePropertyByID", "propertyID", propertyID))
        Assert.Equal("0", Count("bvc_ProductTypeXProductProperty", "PropertyID = " & propertyID))
    End Sub

    <Fact>
    Public Sub ChoicesWithTheirItemsAreAddedToAProductAndRemoved()
        NewProduct()
        ' The response echoes the pc parameter back with its new ID, which is where the choice ID
        ' is read from.
        Dim choiceID As String = Field(Send("Catalog_Products_AddProductChoice", "productID", ProductID, "pc", New Soap.Raw("<PropertyName>CS test size</PropertyName><DisplayName>Size</DisplayName><TypeCode>DropDownList</TypeCode>")), "pc", "ID")
        Assert.Equal("true", Result("Catalog_ProductChoicesItems_CreateNew", "pci", New Soap.Raw("<ChoiceID>" & choiceID & "</ChoiceID><DisplayText>Large</DisplayText><PriceAdjustment>2</PriceAdjustment>")))
        Assert.Equal("Large", Soap.Value(Send("Catalog_ProductChoices_GetChoicesForProduct", "productID", ProductID), "DisplayText"))
        ' A choice of one product alone goes with its items once the product lets it go.
        Assert.Equal("true", Result("Catalog_Products_RemoveProductChoice", "productID", ProductID, "productChoiceID", choiceID))
        Assert.Equal("0", Count("bvc_ProductChoice", "ID = " & choiceID))
        Assert.Equal("0", Count("bvc_ProductChoiceItem", "ChoiceID = " & choiceID))
    End Sub

    <Fact>
    Public Sub ImagesAreAddedReadAndDeleted()
        ' This test makes no product row; the image refers to CS-1 by its ID alone.
        Dim imageID As String = Field(Send("Catalog_ProductImages_CreateNewProductImage", "pi", New Soap.Raw("<ProductID>CS-1</ProductID><FileName>images/cs.jpg</FileName><Caption>Side</Caption>")), "pi", "ID")
        Assert.Contains("images/cs.jpg", Result("Catalog_Products_GetAdditionalImagesForProduct", "productID", ProductID))
        Assert.Equal("Side", Field(Send("Catalog_ProductImages_GetProductImage", "imageID", imageID), "Catalog_ProductImages_GetProductImageResult", "Caption"))
        Assert.Equal("true", Result("Catalog_ProductImages_Delete", "imageID", imageID))
        Assert.Equal("0", Count("bvc_ProductImage", "ProductID = 'CS-1'"))
    End Sub

    <Fact>
    Public Sub InventoryKeysAreStoredAdjustedAndDeleted()
        NewProduct()
        ' Key "1-2" is stored with a quantity of 3 and adjusted by 2, so 3 + 2 = 5 reads back as
        ' Qty.
        Assert.Equal("true", Result("Catalog_ProductInventory_CreateNewByFields", "productID", ProductID, "inventoryKey", "1-2", "qty", 3, "sku", "CS-1-RED"))
        Assert.Equal("true", Result("Catalog_ProductInventory_AdjustProductKeyInventory", "productID", ProductID, "inventoryKey", "1-2", "adjustment", 2))
        Assert.Equal("5", Soap.Value(Send("Catalog_ProductInventory_GetInventoryForProduct", "productID", ProductID), "Qty"))
        Assert.Equal("true", Result("Catalog_ProductInventory_DeleteForProduct", "productID", ProductID))
        Assert.Equal("0", Count("bvc_ProductInventory", "ProductID = 'CS-1'"))
    End Sub

    <Fact>
    Public Sub ReviewsShowOnceApprovedAndAreDeleted()
        ' A new review starts unapproved, so with showNotApproved False it is missing until
        ' ApproveReview runs.
        Dim reviewID As String = Field(Send("Catalog_ProductReviews_CreateNew", "review", New Soap.Raw("<ProductID>CS-1</ProductID><Rating>4</Rating><Description>CS test review</Description>")), "review", "ID")
        Assert.DoesNotContain("CS test review", Result("Catalog_ProductReviews_GetForProduct", "productID", ProductID, "showNotApproved", False))
        Assert.Equal("true", Result("Catalog_ProductReviews_ApproveReview", "reviewID", reviewID))
        Assert.Contains("CS test review", Result("Catalog_ProductReviews_GetForProduct", "productID", ProductID, "showNotApproved", False))
        Assert.Equal("true", Result("Catalog_ProductReviews_Delete", "reviewID", reviewID))
        Assert.Equal("0", Count("bvc_ProductReview", "ProductID = 'CS-1'"))
    End Sub

    <Fact>
    Public Sub VolumePricesApplyFromTheirQuantityAndAreDeleted()
        NewProduct()
        Assert.Equal("true", Result("Catalog_ProductVolumeDiscounts_CreateNew", "productID", ProductID, "qty", 10, "price", 8.5D))
        ' The level starts at 10, so asking at 12 finds it. Its price comes back as the text
        ' "8.5000".
        Dim price As XmlDocument = Send("Catalog_ProductVolumeDiscounts_GetByQtyForProduct", "qty", 12, "productID", ProductID)
        Assert.Equal("8.5000", Soap.Value(price, "Price"))
        Assert.Equal("true", Result("Catalog_ProductVolumeDiscounts_Delete", "id", Soap.Value(price, "ID")))
        ' Once its only level is deleted by ID, no CS-1 row is left with UseVolumePricing set.
        Assert.Equal("0", Count("bvc_Product", "ID = 'CS-1' AND UseVolumePricing = 1"))
    End Sub

    <Fact>
    Public Sub FilesAreDownloadedUnderAKeyWithinTheirLimitAndDeleted()
        ' No product row is created here. With maxdownloads 1, the first RecordDownload under the
        ' key returns true and the second returns false.
        Assert.Equal("true", Result("Catalog_ProductFiles_AddNewFileDownload", "productID", ProductID, "availableminutes", 0, "maxdownloads", 1, "filename", "cs-manual.pdf", "title", "Manual"))
        Dim fileID As String = Soap.Value(Send("Catalog_ProductFiles_GetDownloadsForProduct", "productID", ProductID), "ID")
        Assert.Equal("cs-manual.pdf", Result("Catalog_ProductFiles_GetFileName", "fileID", fileID))
        Assert.Equal("true", Result("Catalog_ProductFiles_CreateDownloadKey", "downloadKey", "CS-KEY", "fileID", fileID))
        Assert.Equal("true", Result("Catalog_ProductFiles_RecordDownload", "downloadKey", "CS-KEY", "fileID", fileID))
        Assert.Equal("false", Result("Catalog_ProductFiles_RecordDownload", "downloadKey", "CS-KEY", "fileID", fileID))
        Assert.Equal("true", Result("Catalog_ProductFiles_DeleteFileDownload", "fileID", fileID, "productID", ProductID))
        ' Deleting the file also removes its download keys.
        Assert.Equal("0", Count("bvc_ProductFileDownload", "DownloadKey = 'CS-KEY'"))
    End Sub

End Class
