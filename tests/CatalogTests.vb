Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' Catalog rules that the catalog admin rests on, run against the test database: sort order and
''' moves, inventory adjustment and status, clone, and what deleting a category leaves.
''' </summary>
Public Class CatalogTests

    ''' <summary>
    ''' Any product left under this ID by an earlier run is deleted first, so each test starts from
    ''' a fresh row. The new product is active and priced at 10, and the tests below count, list,
    ''' clone and adjust it.
    ''' </summary>
    Private Shared Function NewProduct(ByVal id As String) As Catalog.Product
        Products.Delete(id)
        Dim p As New Catalog.Product With {.ID = id, .ProductName = "Product " & id, .SitePrice = 10D, .Status = Catalog.ProductStatus.Active}
        Return Products.CreateNewProduct(p)
    End Function

    <Fact>
    Public Sub CategoriesMoveWithinTheirParentAndDeletingOneLiftsItsChildren()
        TestSite.UseTestDatabase()
        ' With every category removed, Top, A and B are the only categories. A and B are then the
        ' first and second children of Top, which fixes the results of the moves below.
        Categories.DeleteAllCategoriesFromSite()
        Dim top As Catalog.Category = Categories.CreateNewCategory("Top", 0)
        Dim a As Catalog.Category = Categories.CreateNewCategory("A", top.ID)
        Dim b As Catalog.Category = Categories.CreateNewCategory("B", top.ID)
        Dim child As Catalog.Category = Categories.CreateNewCategory("Under A", a.ID)
        ' Name uniqueness is checked within a parent: "A" exists under Top but not at the root,
        ' which is parent 0.
        Assert.True(Categories.CategoryNameAlreadyExists("A", top.ID))
        Assert.False(Categories.CategoryNameAlreadyExists("A", 0))
        ' A is first under Top, so moving it up returns False. B is second, so it moves up and
        ' becomes row 0 of the ordered child list.
        Assert.False(Categories.MoveCategoryUp(a.ID))
        Assert.True(Categories.MoveCategoryUp(b.ID))
        Assert.Equal("B", Categories.ListChildCategories(top.ID).Rows(0)("Name"))
        ' After that swap A is last, so moving it down fails. Moving B down puts the order back to
        ' A, B.
        Assert.False(Categories.MoveCategoryDown(a.ID))
        Assert.True(Categories.MoveCategoryDown(b.ID))
        Assert.Equal("A", Categories.ListChildCategories(top.ID).Rows(0)("Name"))
        NewProduct("CAT-P1")
        Categories.AddProductToCategory(a.ID, "CAT-P1")
        ' GetItemCount counts the product linked in the line above, giving 1.
        Assert.Equal(1, Categories.GetItemCount(a.ID))
        ' Deleting A moves its child up to A's parent, Top. It drops the product's link to A but
        ' keeps the product itself. Deleting the same ID a second time returns False.
        Assert.True(Categories.DeleteCategory(a.ID))
        Assert.Equal(top.ID, Categories.GetCategory(child.ID).ParentID)
        Assert.Equal(0, Products.GetCategories("CAT-P1").Rows.Count)
        Assert.NotNull(Products.GetProduct("CAT-P1"))
        Assert.False(Categories.DeleteCategory(a.ID))
    End Sub

    <Fact>
    Public Sub InventoryAdjustmentsSetTheStatusAgainstTheLowStockLevel()
        TestSite.UseTestDatabase()
        ' Inventory tracking is switched on explicitly because the status checks below depend on
        ' it.
        WebAppSettings.DisableInventory = False
        Dim p As Catalog.Product = NewProduct("INV-P1")
        ' The low-stock notice is 2 and the unavailable status is Backorder. Stock of 3 gives
        ' Available; 3 - 1 = 2 reaches the notice level and gives Backorder.
        p.InventoryLowStockNotice = 2
        p.InventoryNotAvailableStatus = Catalog.ProductInventoryStatus.Backorder
        Products.Update(p)
        Assert.True(ProductInventory.SetProductInventoryTo("INV-P1", 3))
        Assert.Equal(Catalog.ProductInventoryStatus.Available, Products.GetProduct("INV-P1").InventoryStatus)
        Assert.True(ProductInventory.AdjustProductInventory("INV-P1", -1))
        Assert.Equal(2, Products.GetProduct("INV-P1").InventoryAvailableQty)
        Assert.Equal(Catalog.ProductInventoryStatus.Backorder, Products.GetProduct("INV-P1").InventoryStatus)
        ' The combination key does not depend on the order of the item IDs: (7, 3) and (3, 7) give
        ' the same key.
        Dim key As String = ProductChoices.GenerateInventoryKeyForItemIDs(7, 3)
        Assert.Equal(key, ProductChoices.GenerateInventoryKeyForItemIDs(3, 7))
        ' The combination row starts at 0. Adjusting an unknown key returns False. Adding 5 to the
        ' created key brings its Qty to 5 and the product's status back to Available.
        Assert.True(ProductInventory.CreateNew("INV-P1", key, 0, "INV-P1-RED"))
        Assert.False(ProductInventory.AdjustProductKeyInventory("INV-P1", "no-such-key", 5))
        Assert.True(ProductInventory.AdjustProductKeyInventory("INV-P1", key, 5))
        Assert.Equal(5, ProductInventory.GetInventoryForProduct("INV-P1")(0).Qty)
        Assert.Equal(Catalog.ProductInventoryStatus.Available, Products.GetProduct("INV-P1").InventoryStatus)
        ' Adjusting an unknown product ID returns False rather than throwing.
        Assert.False(ProductInventory.AdjustProductInventory("NO-SUCH-PRODUCT", 1))
    End Sub

    <Fact>
    Public Sub CloneCopiesTheProductWithWhatHangsOnIt()
        TestSite.UseTestDatabase()
        Dim source As Catalog.Product = NewProduct("CLONE-SRC")
        NewProduct("CLONE-REL")
        ' Removes a clone left by an earlier run, because Clone is about to create CLONE-NEW.
        Products.Delete("CLONE-NEW")
        Dim c As Catalog.Category = Categories.CreateNewCategory("Clones", 0)
        Categories.AddProductToCategory(c.ID, "CLONE-SRC")
        Products.AddRelatedItemToProduct("CLONE-SRC", "CLONE-REL")
        ProductVolumeDiscounts.CreateNew("CLONE-SRC", 10, 8D)
        Dim choice As New Catalog.ProductChoice With {.PropertyName = "Colour", .DisplayName = "Colour", .TypeCode = Catalog.ProductChoiceType.DropDownList}
        Assert.True(Products.AddProductChoice("CLONE-SRC", choice))
        ' Clone copies the product row to the new ID together with its category link, related
        ' item, choice and volume discount. Each of these is checked in turn below.
        Dim copy As Catalog.Product = Products.Clone("CLONE-SRC", "CLONE-NEW")
        Assert.Equal(source.ProductName, copy.ProductName)
        Assert.Equal(1, Products.GetCategories("CLONE-NEW").Rows.Count)
        Assert.Equal("CLONE-REL", Products.GetRelatedItems("CLONE-NEW", True).Rows(0)("ID"))
        Assert.Equal(1, ProductChoices.GetChoicesForProduct("CLONE-NEW").Length)
        ' A quantity of 12 falls in the tier that starts at 10, so the clone's price for it is 8.
        Assert.Equal(8D, CDec(ProductVolumeDiscounts.GetByQtyForProduct(12, "CLONE-NEW").Tables(0).Rows(0)("Price")))
        ' Cloning an unknown source returns Nothing.
        Assert.Null(Products.Clone("NO-SUCH-PRODUCT", "CLONE-NONE"))
        ' After the clone is deleted the source still has its category link, which shows the copy
        ' had link rows of its own.
        Assert.True(Products.Delete("CLONE-NEW"))
        Assert.Equal(1, Products.GetCategories("CLONE-SRC").Rows.Count)
    End Sub

    <Fact>
    Public Sub ChoiceItemsMoveWithinTheirChoiceAndSharedChoicesInUseStay()
        TestSite.UseTestDatabase()
        ' The choice is created on its own, not through a product. Its ID is read from choice.ID
        ' after CreateNew, so CreateNew fills that field in.
        Dim choice As New Catalog.ProductChoice With {.IsShared = True, .PropertyName = "Size", .DisplayName = "Size", .TypeCode = Catalog.ProductChoiceType.DropDownList}
        Assert.True(ProductChoices.CreateNew(choice))
        For Each t As String In New String() {"Small", "Medium", "Large"}
            ProductChoicesItems.CreateNew(New Catalog.ProductChoiceItem With {.ChoiceID = choice.ID, .DisplayText = t})
        Next
        ' Items come back in their stored order: Small, Medium, Large.
        Dim items() As Catalog.ProductChoiceItem = ProductChoicesItems.GetItemsForChoice(choice.ID)
        ' Moving Small down swaps it with Medium. items(1) is Medium, which is now first, so
        ' moving it up returns False and the order stays Medium, Small, Large.
        Assert.True(ProductChoicesItems.MoveDown(items(0).ID, choice.ID))
        Assert.False(ProductChoicesItems.MoveUp(items(1).ID, choice.ID))
        Assert.Equal("Medium,Small,Large", String.Join(",", Array.ConvertAll(ProductChoicesItems.GetItemsForChoice(choice.ID), Function(i) i.DisplayText)))
        NewProduct("CHOICE-P1")
        Assert.True(Products.AddProductChoiceByID("CHOICE-P1", choice.ID))
        ' While a product uses the choice, Delete refuses it and returns False. Once the link is
        ' removed, the same delete goes through.
        Assert.False(ProductChoices.Delete(choice.ID))
        Products.RemoveProductChoice("CHOICE-P1", choice.ID)
        Assert.True(ProductChoices.Delete(choice.ID))
    End Sub

End Class
