Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' The catalog admin over HTTP: products and their pages, categories, reviews, inventory
''' reports, the Amazon import and the catalog plug-in pages.
''' </summary>
Public Class CatalogAdminTests

    Private Shared Function Admin() As Browser
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        Return AdminTests.SignIn("admin@store.example", "password")
    End Function

    Private Shared Function CategoryID(ByVal name As String) As Integer
        Return CInt(TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(ID AS CHAR) FROM bvc_Category WHERE Name = '" & name & "'"))
    End Function

    <Fact>
    Public Sub ProductIsCreatedEditedClonedAndDeletedFromTheProductsPage()
        ' Deletes PJ-ONE and PJ-TWO before starting, so that a run which stopped before its
        ' Finally cannot make the first add fail with the "already exists" message.
        Dim b As Browser = Admin()
        Products.Delete("PJ-ONE")
        Products.Delete("PJ-TWO")
        Try
            b.Get("BVAdmin/products_products.aspx")
            Assert.Contains(">Generic Product</option>", b.Html)
            ' The new ID is typed in lower case with spaces around it. The redirect to the edit
            ' page for PJ-ONE shows that the page trims and upper-cases it, which is also why
            ' "Pj-One" is later refused as a duplicate.
            b.Post("btnAddProduct", "NewIDField", " pj-one ")
            Assert.Contains("products_products_edit.aspx?id=PJ-ONE", b.Url)
            ' A single save posts the whole edit form. The long description keeps its CR LF pair,
            ' as checked below, and chkActive "on" is what makes the status Active.
            b.Post("btnSave", "chkActive", "on", "ProductNameField", "Pj Garden Spade", "ShortDescriptionField", "A sturdy spade.", "LongDescriptionField", "Forged steel." & vbCrLf & "Ash handle.",
                   "ListPriceField", "30", "SitePriceField", "24.50", "SiteCostField", "11", "MinimumQtyField", "2", "ShippingWeightField", "3.5", "MetaTitleField", "Spade")
            Dim p As Catalog.Product = Products.GetProduct("PJ-ONE")
            Assert.Equal("Pj Garden Spade", p.ProductName)
            Assert.Equal("A sturdy spade.", p.ShortDescription)
            Assert.Equal("Forged steel." & vbCrLf & "Ash handle.", p.LongDescription)
            ' The price was posted as the text "24.50" and reads back as the decimal 24.5.
            Assert.Equal(24.5D, p.SitePrice)
            Assert.Equal(2, p.MinimumQty)
            Assert.Equal("Spade", p.MetaTitle)
            Assert.Equal(Catalog.ProductStatus.Active, p.Status)
            b.Get("BVAdmin/products_products.aspx")
            Assert.Contains("already exists", b.Post("btnAddProduct", "NewIDField", "Pj-One"))
            ' Find narrows the grid to the keyword, so the single RowSelector "on" posted next
            ' selects the PJ-ONE row. Clone copies that row under the new ID, which again comes
            ' back upper-cased as PJ-TWO.
            b.Post("btnFind", "KeywordField", "Pj Garden")
            b.Post("btnClone", "RowSelector", "on", "CloneIDField", "pj-two")
            Assert.Contains("products_products_edit.aspx?id=PJ-TWO", b.Url)
            Assert.Equal("Pj Garden Spade", Products.GetProduct("PJ-TWO").ProductName)
            b.Get("BVAdmin/products_products.aspx")
            ' After the clone, both products match "Pj Garden". One selector "on" still deletes
            ' only one of them, so exactly one of the two IDs remains in bvc_Product.
            b.Post("btnFind", "KeywordField", "Pj Garden")
            b.Post("btnDelete", "RowSelector", "on")
            Assert.Equal(1, CInt(TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(COUNT(*) AS CHAR) FROM bvc_Product WHERE ID IN ('PJ-ONE', 'PJ-TWO')")))
        Finally
            ' Removes both IDs however far the test got, so that reruns start from nothing.
            Products.Delete("PJ-ONE")
            Products.Delete("PJ-TWO")
        End Try
    End Sub

    <Fact>
    Public Sub ProductPagesSaveInventoryRelatedItemsDiscountsFilesAndImages()
        Dim b As Browser = Admin()
        ' Both products are recreated on each run: PS-ONE is the one whose pages are edited, and
        ' PS-REL is the one added to it as a related item. Both are active, with a site price of
        ' 20.
        For Each id As String In New String() {"PS-ONE", "PS-REL"}
            Products.Delete(id)
            Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = "Ps " & id, .SitePrice = 20D, .Status = Catalog.ProductStatus.Active})
        Next
        ' A blank 400 by 300 PNG is written into the site's images folder for the images page to
        ' resize. The Finally deletes it together with the two sizes made from it.
        Dim image As String = IO.Path.Combine(TestSite.SrcPath, "images", "ps-test.png")
        Using bmp As New Drawing.Bitmap(400, 300)
            bmp.Save(image, Drawing.Imaging.ImageFormat.Png)
        End Using
        Try
            ' The choice and its Small item are made through the services, not the pages, so the
            ' inventory page shows one variant whose fields carry that item's ID.
            Dim size As New Catalog.ProductChoice With {.PropertyName = "Ps Size", .DisplayName = "Size", .TypeCode = Catalog.ProductChoiceType.DropDownList}
            Products.AddProductChoice("PS-ONE", size)
            Dim small As New Catalog.ProductChoiceItem With {.ChoiceID = size.ID, .DisplayText = "Small"}
            ProductChoicesItems.CreateNew(small)
            b.Get("BVAdmin/products_products_edit_inventory.aspx?id=PS-ONE")
            ' The variant's fields are named VariantQty and SKUField followed by small.ID.
            ' lstNotAvailableStatus 2 reads back as Backorder. A stock of 12 against a low-stock
            ' notice of 2 leaves the status Available.
            b.Post("btnOK", "AvailableQtyField", "12", "LowStockNoticeField", "2", "lstNotAvailableStatus", "2", "VariantQty" & small.ID, "7", "SKUField" & small.ID, "PS-S")
            ' The first inventory key of PS-ONE is the saved variant, and its InventoryKey is the
            ' item's ID as text.
            Dim key As Catalog.ProductInventoryKey = ProductInventory.GetInventoryForProduct("PS-ONE")(0)
            Assert.Equal(small.ID.ToString, key.InventoryKey)
            Assert.Equal(7, key.Qty)
            Assert.Equal("PS-S", key.SKU)
            Dim p As Catalog.Product = Products.GetProduct("PS-ONE")
            Assert.Equal(12, p.InventoryAvailableQty)
            Assert.Equal(Catalog.ProductInventoryStatus.Backorder, p.InventoryNotAvailableStatus)
            Assert.Equal(Catalog.ProductInventoryStatus.Available, p.InventoryStatus)
            b.Get("BVAdmin/products_products_edit_related.aspx?id=PS-ONE")
            b.Post("btnFind", "KeywordField", "Ps PS-REL")
            ' The selected search row becomes a related item. It appears in the page's list and is
            ' the first row that GetRelatedItems returns.
            b.Post("btnAddCategories", "RowSelector", "on")
            Assert.Contains(">Ps PS-REL</option>", b.Html)
            Assert.Equal("PS-REL", Products.GetRelatedItems("PS-ONE", True).Rows(0)("ID"))
            b.Get("BVAdmin/products_products_edit_VolumeDiscounts.aspx?id=PS-ONE")
            ' A level of quantity 10 at price 15 is found by asking at a quantity of exactly 10,
            ' so a level applies from its own quantity on.
            b.Post("btnAddNewLevel", "QtyField", "10", "PriceField", "15")
            Assert.Equal(15D, CDec(ProductVolumeDiscounts.GetByQtyForProduct(10, "PS-ONE").Tables(0).Rows(0)("Price")))
            b.Get("BVAdmin/products_products_edit_files.aspx?id=PS-ONE")
            ' The uploaded text is stored in the files folder under the product ID, an underscore,
            ' the file name and a .config ending, which is checked by reading
            ' PS-ONE_manual.txt.config back.
            b.PostFile("AddFileButton", "FileUpload1", "manual.txt", "How to dig.", "rbUpload", "rbUpload", "TitleField", "Manual", "MaxDownloads", "3")
            Assert.Contains("manual.txt", b.Html)
            Dim fileID As String = Files.GetDownloadsForProduct("PS-ONE").Rows(0)("ID").ToString
            Assert.Equal("How to dig.", IO.File.ReadAllText(IO.Path.Combine(TestSite.SrcPath, "files", "PS-ONE_manual.txt.config")))
            ' With Max Downloads empty no file is added, and none is left behind, uploaded or copied.
            Assert.Contains("Conversion from string", b.PostFile("AddFileButton", "FileUpload1", "notes.txt", "Notes.", "TitleField", "Notes", "MaxDownloads", ""))
            Assert.False(IO.File.Exists(IO.Path.Combine(TestSite.SrcPath, "files", "PS-ONE_notes.txt.config")))
            ' The second case picks a file that already sits in the files folder as a local
            ' source. It is turned away the same way, and the product keeps only the one manual
            ' download.
            IO.File.WriteAllText(IO.Path.Combine(TestSite.SrcPath, "files", "notes.txt"), "Notes.")
            Assert.Contains("Conversion from string", b.Post("AddFileButton", "FileSource", "rbLocal", "ExistingFile", "notes.txt", "MaxDownloads", ""))
            Assert.False(IO.File.Exists(IO.Path.Combine(TestSite.SrcPath, "files", "PS-ONE_notes.txt.config")))
            Assert.Equal(1, Files.GetDownloadsForProduct("PS-ONE").Rows.Count)
            ' The image row is created first because its ID forms the AAID query parameter that
            ' assigns the image file to that row.
            Dim img As New Catalog.ProductImage With {.ProductID = "PS-ONE"}
            ProductImages.CreateNewProductImage(img)
            b.Get("BVAdmin/products_products_edit_images.aspx?id=PS-ONE&AAID" & img.ID & "=/images/ps-test.png")
            ' The small size keeps the 4:3 shape of the original: 110 / 400 = 0.275, and 300 ×
            ' 0.275 = 82.5, shown as 82.
            Assert.Contains("110 x 82", b.Html)
            p = Products.GetProduct("PS-ONE")
            ' The small and medium copies are written beside the original with _small and _medium
            ' added to the name, while the additional image row keeps the original path.
            Assert.Equal("/images/ps-test_small.png", p.ImageFileSmall)
            Assert.Equal("/images/ps-test_medium.png", p.ImageFileMedium)
            Assert.Equal("/images/ps-test.png", ProductImages.GetProductImage(img.ID).FileName)
        Finally
            Products.Delete("PS-ONE")
            Products.Delete("PS-REL")
            ' File.Delete does nothing for a missing path, so the list can name files that a
            ' failed run never made.
            For Each f As String In New String() {"images/ps-test.png", "images/ps-test_small.png", "images/ps-test_medium.png", "files/PS-ONE_manual.txt.config", "files/notes.txt", "files/PS-ONE_notes.txt.config"}
                IO.File.Delete(IO.Path.Combine(TestSite.SrcPath, f))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SharedChoicesWithItemsAndPropertiesAreManaged()
        Dim b As Browser = Admin()
        ' Choices named "Pc ..." left over from an earlier run are removed first.
        TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ProductChoice WHERE PropertyName LIKE 'Pc %'")
        Try
            b.Get("BVAdmin/Products_ProductChoices.aspx")
            ' The type picked in lstChoiceType opens a new choice in its editor, with the new ID
            ' in the URL.
            b.Post("btnNew", "lstChoiceType", "2")
            Assert.Contains("Products_ProductChoices_Edit.aspx?id=", b.Url)
            ' On the choice editor, btnNew saves the names and moves on to the item editor for a
            ' first item.
            b.Post("btnNew", "PropertyNameField", "Pc Colour", "DisplayNameField", "Colour")
            Assert.Contains("Products_ProductChoices_EditItem.aspx", b.Url)
            ' The first OK saves the item Red and returns to the choice editor. The second OK
            ' saves the choice and goes back to the list, where "Pc Colour" shows.
            b.Post("btnOK", "DisplayTextField", "Red", "PriceAdjustmentField", "1.50")
            Assert.Contains("Red", b.Html)
            b.Post("btnOK")
            Assert.Contains("Pc Colour", b.Html)
            Dim choice As Integer = CInt(TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(ID AS CHAR) FROM bvc_ProductChoice WHERE PropertyName = 'Pc Colour'"))
            Dim item As Catalog.ProductChoiceItem = ProductChoicesItems.GetItemsForChoice(choice)(0)
            Assert.Equal("Red", item.DisplayText)
            Assert.Equal(1.5D, item.PriceAdjustment)
            ' The clone is made from the selected row under the name given in CloneIDField.
            b.Post("btnClone", b.FieldName("RowSelector"), "on", "CloneIDField", "Pc Colour Copy")
            Assert.Contains("Pc Colour Copy", b.Html)
            b.Get("BVAdmin/Products_ProductProperties.aspx")
            ' A property made this way is saved as "New Property". The Finally removes it along
            ' with its links to product types.
            b.Post("btnNew", "lstProductType", "1")
            Assert.Contains("Products_ProductProperties_Edit.aspx?newmode=1&id=", b.Url)
        Finally
            ' Items are deleted before their choices, and type links before their property, so no
            ' row is left pointing at a removed parent.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ProductChoiceItem WHERE ChoiceID IN (SELECT ID FROM bvc_ProductChoice WHERE PropertyName LIKE 'Pc %')")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ProductChoice WHERE PropertyName LIKE 'Pc %'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE x FROM bvc_ProductTypeXProductProperty x JOIN bvc_ProductProperty p ON p.ID = x.PropertyID WHERE p.PropertyName = 'New Property'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ProductProperty WHERE PropertyName = 'New Property'")
        End Try
    End Sub

    <Fact>
    Public Sub CategoriesAreCreatedEditedFilledMovedAndDeleted()
        Dim b As Browser = Admin()
        ' The product exists to be found by the keyword "Catpage Walking" and added to the
        ' category.
        Products.Delete("CATPAGE-1")
        Products.CreateNewProduct(New Catalog.Product With {.ID = "CATPAGE-1", .ProductName = "Catpage Walking Boot", .Status = Catalog.ProductStatus.Active})
        Try
            b.Get("BVAdmin/products_categories.aspx?CategoryID=0")
            ' Adding a root category with no name returns a message containing "instead of".
            Assert.Contains("instead of", b.Post("NewRootCategoryButton"))
            b.Post("NewRootCategoryButton", "CategoryNameField", "Catpage Shoes")
            Dim shoes As Integer = CategoryID("Catpage Shoes")
            ' Boots is added under Shoes, as the refused delete further down confirms.
            b.Post("btnNewSub", "SubCategoryField", "Catpage Boots")
            Assert.Contains(">Catpage Boots</option>", b.Html)
            ' Adding the same sub category name a second time is refused.
            Assert.Contains("already exist", b.Post("btnNewSub", "SubCategoryField", "Catpage Boots"))
            b.Post("btnEdit", "lstCurrent", shoes.ToString)
            Assert.Contains("products_categories_edit.aspx?id=" & shoes, b.Url)
            ' Choosing rbDisplayList saves the List display type, with a list size of 7.
            b.Post("SaveButton", "NameField", "Catpage Footwear", "DescriptionField", "Shoes and boots", "Display", "rbDisplayList", "ListSizeField", "7")
            Dim c As Catalog.Category = Categories.GetCategory(shoes)
            Assert.Equal("Catpage Footwear", c.Name)
            Assert.Equal(Catalog.CategoryDisplayType.List, c.DisplayType)
            Assert.Equal(7, c.ListSize)
            b.Get("BVAdmin/products_categories_edit_products.aspx?id=" & shoes)
            b.Post("btnFind", "KeywordField", "Catpage Walking")
            b.Post("btnAdd", "RowSelector", "on")
            Assert.Contains(">Catpage Walking Boot</option>", b.Html)
            Assert.Equal(1, Categories.GetItemCount(shoes))
            b.Get("BVAdmin/products_categories.aspx?CategoryID=" & shoes)
            ' Although the page is showing Shoes, the root button adds Hats at the top level,
            ' which is why ListChildCategories(0) finds it below.
            b.Post("NewRootCategoryButton", "CategoryNameField", "Catpage Hats")
            Dim hats As Integer = CategoryID("Catpage Hats")
            b.Post("btnUp", "lstCurrent", hats.ToString)
            Dim top As DataTable = Categories.ListChildCategories(0)
            ' Both categories are top level, so their SortOrder values are compared; moving Hats
            ' up gives it the smaller one.
            Assert.True(top.Select("ID = " & hats)(0)("SortOrder") < top.Select("ID = " & shoes)(0)("SortOrder"))
            ' Shoes cannot be deleted while Boots is under it. Once Boots is gone, the delete page
            ' reports the 1 product in Shoes and waits for btnDelete.
            Assert.Contains("Please delete sub categories first.", b.Get("BVAdmin/products_categories_delete.aspx?id=" & shoes & "&retID=0"))
            Categories.DeleteCategory(CategoryID("Catpage Boots"))
            Assert.Contains("1 items", b.Get("BVAdmin/products_categories_delete.aspx?id=" & shoes & "&retID=0"))
            b.Post("btnDelete")
            Assert.Null(Categories.GetCategory(shoes))
            ' Hats has no sub categories and no items, so just opening its delete page removes it
            ' and returns to the list given by retID, which is CategoryID=0.
            b.Get("BVAdmin/products_categories_delete.aspx?id=" & hats & "&retID=0")
            Assert.Null(Categories.GetCategory(hats))
            Assert.EndsWith("products_categories.aspx?CategoryID=0", b.Url)
        Finally
            ' Removes every category whose name starts with Catpage, whichever steps ran.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Category WHERE Name LIKE 'Catpage%'")
            Products.Delete("CATPAGE-1")
        End Try
    End Sub

    <Fact>
    Public Sub CategorySettingsPageSavesItsSettings()
        Dim b As Browser = Admin()
        ' Both settings are read first so the Finally can post them back through the same page.
        Dim tabs As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'MenuMaxTabs'")
        Dim nextText As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'PagerNext'")
        Try
            b.Get("BVAdmin/configuration_categories.aspx")
            Assert.Contains("Changes Saved", b.Post("btnSave", "MenuMaxTabsField", "4", "PagerNext", "Onward"))
            Assert.Equal("4", TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'MenuMaxTabs'"))
            ' After reloading, the saved text appears as the field's value.
            Assert.Contains("value=""Onward""", b.Get("BVAdmin/configuration_categories.aspx"))
        Finally
            b.Post("btnSave", "MenuMaxTabsField", tabs, "PagerNext", nextText)
        End Try
    End Sub

    <Fact>
    Public Sub ReviewIsEditedApprovedAndDeletedFromItsEditor()
        Dim b As Browser = Admin()
        ' The review points at a product ID that the test never creates; the editor works from the
        ' review row alone.
        Dim review As New Catalog.ProductReview With {.ProductID = "REVIEWED-1", .Rating = 2, .Description = "Fine shoes."}
        ProductReviews.CreateNew(review)
        Try
            b.Get("BVAdmin/products_reviews_Edit.aspx?ReviewID=" & review.ID)
            Assert.Contains("Fine shoes.", b.Html)
            ' A Karma value that is not a number is turned away with a message about whole
            ' numbers.
            Assert.Contains("whole numbers", b.Post("btnOK", "KarmaField", "lots"))
            b.FollowRedirects = False
            ' Approving and saving sends the browser on to the moderation list, which the next
            ' check reads from b.Url.
            b.Post("btnOK", "RatingField", "5", "KarmaField", "3", "DescriptionField", "Great shoes.", "chkApproved", "on")
            Assert.EndsWith("Products_ReviewsToModerate.aspx", b.Url)
            Dim saved As Catalog.ProductReview = ProductReviews.GetReview(review.ID)
            Assert.True(saved.Approved)
            Assert.Equal(5, saved.Rating)
            Assert.Equal("Great shoes.", saved.Description)
            ' With DOC=1, Cancel removes the review and goes to ReturnURL, as the two checks after
            ' it show.
            b.Get("BVAdmin/products_reviews_Edit.aspx?ReviewID=" & review.ID & "&DOC=1&ReturnURL=admindefault.aspx")
            b.Post("btnCancel")
            Assert.EndsWith("admindefault.aspx", b.Url)
            Assert.Null(ProductReviews.GetReview(review.ID))
        Finally
            ' This covers runs that fail before Cancel; after a passing run the review is already
            ' gone.
            ProductReviews.Delete(review.ID)
        End Try
    End Sub

    <Fact>
    Public Sub InventoryPagesListStockAndTakeCountsAndXml()
        Dim b As Browser = Admin()
        Products.Delete("STOCK-1")
        ' A stock of 1 against a low-stock notice of 1 decides which search filters list the
        ' lantern: filter 0 shows it, filter 1 does not, and the bulk action runs on the filter 4
        ' results.
        Products.CreateNewProduct(New Catalog.Product With {.ID = "STOCK-1", .ProductName = "Stockpage Lantern", .InventoryLowStockNotice = 1})
        Try
            ProductInventory.SetProductInventoryTo("STOCK-1", 1)
            b.Get("BVAdmin/products_inventory2.aspx")
            b.Post("btnFind", "KeywordField", "Stockpage", "SearchFilterField", "0")
            Assert.Contains("Stockpage Lantern", b.Html)
            Assert.DoesNotContain("Stockpage Lantern", b.Post("btnFind", "KeywordField", "Stockpage", "SearchFilterField", "1"))
            b.Post("btnFind", "KeywordField", "Stockpage", "SearchFilterField", "4")
            ' Action 1 with a quantity of 5 adds to the stock, 1 + 5 = 6, and the status becomes
            ' Available.
            b.Post("btnSubmit", "ActionField", "1", "QuantityField", "5")
            Assert.Equal(6, Products.GetProduct("STOCK-1").InventoryAvailableQty)
            Assert.Equal(Catalog.ProductInventoryStatus.Available, Products.GetProduct("STOCK-1").InventoryStatus)
            b.Get("BVAdmin/Inventory.aspx")
            ' The export shows HTML-encoded XML in a textarea. Singleline lets the pattern span
            ' line breaks, and HtmlDecode turns the captured text back into XML.
            Dim xml As String = Net.WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(b.Post("btnExport"), "<textarea[^>]*>(.*?)</textarea>", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value)
            Assert.Contains("STOCK-1", xml)
            ' Stock is set to zero so the import can be seen restoring the exported quantity of 6.
            ProductInventory.SetProductInventoryTo("STOCK-1", 0)
            Assert.Contains("Import complete", b.Post("btnImport", "xmlField", xml))
            Assert.Equal(6, Products.GetProduct("STOCK-1").InventoryAvailableQty)
            ' An XML field holding only a space is refused.
            Assert.Contains("must enter XML", b.Post("btnImport", "xmlField", " "))
        Finally
            Products.Delete("STOCK-1")
        End Try
    End Sub

    <Fact>
    Public Sub AmazonSearchFindsTheStandInsItemsAndImportsOne()
        Dim b As Browser = Admin()
        ' Deleting the product first lets the import add it again.
        Products.Delete("0141439513")
        Try
            b.Get("BVAdmin/products_amazon.aspx")
            b.Post("btnSearch", "KeywordField", "prejudice austen", "lstProductLine", "0")
            Assert.Contains("Pride and Prejudice", b.Html)
            ' The Import button's name is read from the results HTML. Regex.Match takes the first
            ' button, which belongs to the result that is imported.
            Dim import As String = Text.RegularExpressions.Regex.Match(b.Html, "name=""([^""]*)"" value=""Import""").Groups(1).Value
            Assert.Contains("Product 0141439513 added to your store", b.Post(import))
            Dim p As Catalog.Product = Products.GetProduct("0141439513")
            Assert.Equal("Pride and Prejudice", p.ProductName)
            Assert.Equal(7.2D, p.SitePrice)
            ' An imported product takes the price shown in the search result and product type
            ' -100.
            Assert.Equal(-100, p.ProductTypeID)
        Finally
            Products.Delete("0141439513")
        End Try
    End Sub

    <Fact>
    Public Sub PluginPagesLoadModulesFromTheirOwnFolderOnly()
        Dim b As Browser = Admin()
        Dim catalogFolder As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin", "catalog")
        Dim productFolder As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin", "product")
        ' Both plug-in folders are created, but only the catalog folder holds the test control.
        IO.Directory.CreateDirectory(catalogFolder)
        IO.Directory.CreateDirectory(productFolder)
        IO.File.WriteAllText(IO.Path.Combine(catalogFolder, "TestPlugin.ascx"), "<%@ Control %><p>Catalog plug-in here</p>")
        Try
            Assert.Contains("Catalog plug-in here", b.Get("BVAdmin/PluginCatalog.aspx?module=TestPlugin.ascx"))
            ' The product plug-in page does not render the catalog control, whether it is named
            ' with a relative path back into the catalog folder or by its bare name.
            Assert.DoesNotContain("Catalog plug-in here", b.Get("BVAdmin/PluginProduct.aspx?module=..\catalog\TestPlugin.ascx"))
            Assert.DoesNotContain("Catalog plug-in here", b.Get("BVAdmin/PluginProduct.aspx?module=TestPlugin.ascx"))
        Finally
            ' Only the file goes: deleting a folder of the site makes ASP.NET restart it.
            IO.File.Delete(IO.Path.Combine(catalogFolder, "TestPlugin.ascx"))
        End Try
    End Sub

End Class
