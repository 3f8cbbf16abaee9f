Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' The pages the product editor and the catalog pages lead to: choices, categories, reviews,
''' properties, the image browser and the reviews to moderate.
''' </summary>
Public Class ProductEditorTests

    ''' <summary>
    ''' Points the data layer at the running store's database so the products exist where the admin
    ''' pages read them. Each product is deleted and recreated as active and available with 50 in
    ''' stock, and only then does the admin sign in. The returned browser session carries every
    ''' later Get and Post.
    ''' </summary>
    Private Shared Function Admin(ByVal ParamArray productIDs() As String) As Browser
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        For Each id As String In productIDs
            Products.Delete(id)
            Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = "Pe " & id, .SitePrice = 20D, .Status = Catalog.ProductStatus.Active,
                .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = 50})
        Next
        Return AdminTests.SignIn("admin@store.example", "password")
    End Function

    ''' <summary>
    ''' Finds the postback target of the link named linkText in the table row that shows rowText. It
    ''' posts that target as __EVENTTARGET with no button and returns the page the post answers
    ''' with.
    ''' </summary>
    Private Shared Function Link(ByVal b As Browser, ByVal rowText As String, ByVal linkText As String) As String
        Return b.Post(Nothing, "__EVENTTARGET", ContactsAdminTests.RowLink(b, rowText, linkText))
    End Function

    <Fact>
    Public Sub ChoicesAreAddedToAProductAndShowWithTheirPricesInTheStore()
        Dim b As Browser = Admin("PE-CHO")
        ' The shared choice is created through the service, and its ID is read back from the
        ' object after CreateNew for the item and the list post.
        Dim size As New Catalog.ProductChoice With {.IsShared = True, .PropertyName = "Pe Size", .DisplayName = "Size", .TypeCode = Catalog.ProductChoiceType.DropDownList}
        Try
            ProductChoices.CreateNew(size)
            ProductChoicesItems.CreateNew(New Catalog.ProductChoiceItem With {.ChoiceID = size.ID, .DisplayText = "Large", .PriceAdjustment = 2.5D})
            b.Get("BVAdmin/products_products_edit_choices.aspx?id=PE-CHO")
            ' Posting the shared choice's ID from the list with the add button attaches it to the
            ' product, and the answered page then shows its property name.
            Assert.Contains("Pe Size", b.Post("btnAddShared", "lstShared", size.ID.ToString))
            ' Choice type 2 with the new button leads to a choice editor for a new choice, which
            ' the URL check confirms.
            b.Post("btnNew", "lstChoiceType", "2")
            Assert.Contains("Products_ProductChoices_Edit.aspx?id=", b.Url)
            ' Names the new choice. The next post adds a "Red" item at +1.50, and the final OK
            ' saves the choice and returns to the product's choices page.
            b.Post("btnNew", "PropertyNameField", "Pe Colour", "DisplayNameField", "Colour")
            b.Post("btnOK", "DisplayTextField", "Red", "PriceAdjustmentField", "1.50")
            b.Post("btnOK")
            Assert.Contains("Products_Products_Edit_Choices.aspx?ID=PE-CHO", b.Url)
            Assert.Contains("Pe Colour", b.Html)
            b.Get("productinfo.aspx?ProductID=PE-CHO")
            ' The store page writes each item with its price adjustment as currency, so the 2.5
            ' adjustment shows as "+$2.50".
            Assert.Contains("Large +$2.50", b.Html)
            Assert.Contains("Red +$1.50", b.Html)
            b.Get("BVAdmin/products_products_edit_choices.aspx?id=PE-CHO")
            Link(b, "Pe Size", "Remove")
            ' After Remove on the shared choice, only the product's own choice is left; Single
            ' throws if none or more than one remains.
            Assert.Equal("Pe Colour", ProductChoices.GetChoicesForProduct("PE-CHO").Single.PropertyName)
        Finally
            Products.Delete("PE-CHO")
            ' Items are deleted before their choices because this delete finds them through a join
            ' on the choice. Every choice named with the "Pe " prefix goes, shared ones included.
            TestSite.Execute(TestSite.StoreConnection, "DELETE x FROM bvc_ProductChoiceItem x JOIN bvc_ProductChoice c ON c.ID = x.ChoiceID WHERE c.PropertyName LIKE 'Pe %'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ProductChoice WHERE PropertyName LIKE 'Pe %'")
        End Try
    End Sub

    <Fact>
    Public Sub ImagesAreUploadedPickedAndSavedOnAProductAndACategory()
        Dim b As Browser = Admin("PE-IMG")
        Dim cat As Catalog.Category = Categories.CreateNewCategory("Pe Image Category", 0)
        Try
            b.Get("BVAdmin/products_products_edit_images.aspx?id=PE-IMG")
            b.Post("btnSelectSmall")
            Assert.Contains("ImageBrowser.aspx", b.Url)
            ' The upload answers with the image browser listing, which must include the file under
            ' images/products.
            Assert.Contains("images/products/pe-small.png", b.PostFile("btnUpload", "ImageUpload", "pe-small.png", "png"))
            ' Select on the uploaded file's row stores it as the small image; no save button is
            ' posted before the check.
            Link(b, "images/products/pe-small.png", "Select")
            Assert.Equal("images/products/pe-small.png", Products.GetProduct("PE-IMG").ImageFileSmall)
            ' A remote (type -100) product's images aren't shown, and leaving by a tab keeps them.
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_Product SET ProductTypeID = -100 WHERE ID = 'PE-IMG'")
            ' Reopens the images page after the type change, then leaves it through the Info tab
            ' link; the stored image must survive that postback.
            b.Get("BVAdmin/products_products_edit_images.aspx?id=PE-IMG")
            b.Post(Nothing, "__EVENTTARGET", "producttabs$lnkInfo")
            Assert.Equal("images/products/pe-small.png", Products.GetProduct("PE-IMG").ImageFileSmall)
            b.Get("BVAdmin/products_categories_edit.aspx?id=" & cat.ID)
            ' Opens the image browser for the category background. The background is stored only
            ' after SaveButton is posted on the category page.
            b.Post("btnSelectBackground")
            b.PostFile("btnUpload", "ImageUpload", "pe-cat.png", "png")
            Link(b, "images/categories/pe-cat.png", "Select")
            b.Post("SaveButton")
            Assert.Equal("images/categories/pe-cat.png", Categories.GetCategory(cat.ID).ImageURL)
            ' A start directory of ".." above the site is refused with a message instead of a
            ' listing.
            Assert.Contains("outside the site", b.Get("BVAdmin/ImageBrowser.aspx?startDir=.."))
        Finally
            Products.Delete("PE-IMG")
            Categories.DeleteCategory(cat.ID)
            ' The uploads wrote real files into the site's images folders, so they are removed
            ' along with the database rows.
            IO.File.Delete(IO.Path.Combine(TestSite.SrcPath, "images", "products", "pe-small.png"))
            IO.File.Delete(IO.Path.Combine(TestSite.SrcPath, "images", "categories", "pe-cat.png"))
        End Try
    End Sub

    <Fact>
    Public Sub CategoriesAreTickedForAProduct()
        Dim b As Browser = Admin("PE-CAT")
        Dim a As Catalog.Category = Categories.CreateNewCategory("Pe Tick A", 0)
        Dim c As Catalog.Category = Categories.CreateNewCategory("Pe Tick B", 0)
        Try
            Categories.AddProductToCategory(a.ID, "PE-CAT")
            b.Get("BVAdmin/products_products_edit_categories.aspx?id=PE-CAT")
            ' Finds the name attribute of the checkbox whose label, directly after it, has the
            ' given text, read from the current page.
            Dim box As Func(Of String, String) = Function(name) Regex.Match(b.Html, "name=""([^""]+)""[^>]*>\s*<label[^>]*>" & name & "<").Groups(1).Value
            ' Post takes name and value pairs: Nothing leaves category A unticked, and sending
            ' c.ID ticks category B.
            b.Post("btnSaveChanges", box("Pe Tick A"), Nothing, box("Pe Tick B"), c.ID.ToString)
            ' Single throws unless exactly one category remains, and that category must be B.
            Assert.Equal(c.ID, CInt(Products.GetCategories("PE-CAT").Rows.Cast(Of DataRow).Single()("ID")))
        Finally
            Products.Delete("PE-CAT")
            Categories.DeleteCategory(a.ID)
            Categories.DeleteCategory(c.ID)
        End Try
    End Sub

    <Fact>
    Public Sub PropertyIsNamedTypedAndShownOnTheProductEditor()
        Dim b As Browser = Admin("PE-PROP")
        Dim pt As Catalog.ProductType = ProductTypes.CreateNewProductType("Pe Type")
        ' Starts at 0 so that Finally has a value to pass even if the test fails before a property
        ' is made.
        Dim id As Integer = 0
        Try
            b.Get("BVAdmin/Products_ProductProperties.aspx")
            ' New with type 1 creates a property at once and redirects to its editor, whose URL
            ' carries the new ID.
            b.Post("btnNew", "lstProductType", "1")
            id = CInt(Regex.Match(b.Url, "id=(\d+)").Groups(1).Value)
            ' Changing the type list posts back as its own event; at type 4 the page offers a way
            ' to add choices, which the test later expects as DropDown.
            b.Post(Nothing, "__EVENTTARGET", "lstProductType", "lstProductType", "4")
            b.Post("btnAddChoice", "NewChoiceField", "Oak")
            b.Post("btnAddChoice", "NewChoiceField", "Pine")
            ' Each option's value is its choice ID, so Pine's ID is read from the page and posted
            ' as the default.
            Dim pine As String = Regex.Match(b.Html, "value=""(\d+)"">Pine<").Groups(1).Value
            b.Post("btnOK", "PropertyNameField", "Pe Wood", "DisplayNameField", "Pe Timber", "lstDefault", pine)
            Dim p As Catalog.ProductProperty = ProductProperties.GetProperty(id)
            Assert.Equal(Catalog.ProductPropertyType.DropDown, p.TypeCode)
            Assert.Equal(pine, p.DefaultValue)
            ' Linking the property to a product type and giving the product that type is what
            ' makes the product editor show the property with its default selected.
            ProductTypes.AddProperty(pt.ID, id)
            Dim product As Catalog.Product = Products.GetProduct("PE-PROP")
            product.ProductTypeID = pt.ID
            Products.Update(product)
            b.Get("BVAdmin/products_products_edit.aspx?id=PE-PROP")
            Assert.Contains("Pe Timber", b.Html)
            Assert.Matches("<option selected=""selected"" value=""" & pine & """>Pine</option>", b.Html)
            b.Get("BVAdmin/Products_ProductProperties.aspx")
            ' New followed by Cancel must not leave a property behind, so the ID taken from the
            ' editor's URL no longer finds one.
            b.Post("btnNew", "lstProductType", "1")
            Dim added As Integer = CInt(Regex.Match(b.Url, "id=(\d+)").Groups(1).Value)
            b.Post("btnCancel")
            Assert.Null(ProductProperties.GetProperty(added))
        Finally
            Products.Delete("PE-PROP")
            ProductTypes.DeleteProductType(pt.ID)
            ProductProperties.DeleteProperty(id)
        End Try
    End Sub

    <Fact>
    Public Sub ReviewIsApprovedFromTheModerationListAndEditedFromItsProduct()
        Dim b As Browser = Admin("PE-REV")
        Dim r As New Catalog.ProductReview With {.ProductID = "PE-REV", .Rating = 4, .Description = "Pe sturdy and sharp"}
        Try
            CatalogServices.ProductReviews.CreateNew(r)
            ' The dashboard links to the moderation page while an unapproved review exists.
            Assert.Contains("products_ReviewsToModerate.aspx", b.Get("BVAdmin/admindefault.aspx"))
            b.Get("BVAdmin/products_ReviewsToModerate.aspx")
            ' After Approve the moderation list answered no longer contains the review.
            Assert.DoesNotContain("Pe sturdy and sharp", Link(b, "Pe sturdy and sharp", "Approve"))
            Assert.True(CatalogServices.ProductReviews.GetReview(r.ID).Approved)
            b.Get("BVAdmin/products_products_edit_reviews.aspx?id=PE-REV")
            ' Edit from the product's reviews page opens the review editor, and OK brings the
            ' browser back to that product's reviews with the new text.
            Link(b, "Pe sturdy and sharp", "Edit")
            b.Post("btnOK", "DescriptionField", "Pe sturdy, sharp and light")
            Assert.Contains("products_products_edit_reviews.aspx?id=PE-REV", b.Url)
            Assert.Contains("Pe sturdy, sharp and light", b.Html)
        Finally
            Products.Delete("PE-REV")
            CatalogServices.ProductReviews.Delete(r.ID)
        End Try
    End Sub

    <Fact>
    Public Sub TextPropertyShowsWithoutTabsOnTheProductEditor()
        Dim b As Browser = Admin("PE-MEMO")
        Dim pt As Catalog.ProductType = ProductTypes.CreateNewProductType("Pe Memo Type")
        ' The property is created without a TypeCode, and the editor then renders it as a text
        ' area.
        Dim prop As Catalog.ProductProperty = ProductProperties.CreateNewProductProperty(New Catalog.ProductProperty With {.PropertyName = "Pe Memo", .DisplayName = "Pe Notes"})
        Try
            ProductTypes.AddProperty(pt.ID, prop.ID)
            Dim product As Catalog.Product = Products.GetProduct("PE-MEMO")
            product.ProductTypeID = pt.ID
            Products.Update(product)
            Products.SetPropertyValue("PE-MEMO", prop.ID, "Oiled ash")
            b.Get("BVAdmin/products_products_edit.aspx?id=PE-MEMO")
            ' The value must follow the text area's opening tag right after one line break, with
            ' no tabs before it. \r?\n accepts either line ending.
            Assert.Matches("id=""Property" & prop.ID & """[^>]*>\r?\nOiled ash</textarea>", b.Html)
        Finally
            Products.Delete("PE-MEMO")
            ProductTypes.DeleteProductType(pt.ID)
            ProductProperties.DeleteProperty(prop.ID)
        End Try
    End Sub

    <Fact>
    Public Sub PickerSearchOfAnEmptyVendorOrManufacturerListFindsNothing()
        ' Runs against the test database rather than the store.
        TestSite.UseTestDatabase()
        ' The product is created with no vendor or manufacturer, so a careless empty-string match
        ' would find it.
        Products.CreateNewProduct(New Catalog.Product With {.ID = "PE-NONE", .ProductName = "Pe no vendor"})
        Try
            ' Searching with an empty vendor or manufacturer returns no rows, even though this
            ' product has neither.
            Assert.Empty(Products.FindByVendor_Admin("").Rows)
            Assert.Empty(Products.FindByManufacturer_Admin("").Rows)
        Finally
            Products.Delete("PE-NONE")
        End Try
    End Sub

End Class
