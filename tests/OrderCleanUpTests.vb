Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' Merging an order's identical lines and clearing out a user's old carts, run against the test
''' database. The test's users, orders and product are named "OC-..." and removed.
''' </summary>
Public Class OrderCleanUpTests
    Implements IDisposable

    Public Sub New()
        ' The test runs against the test database, and CleanUp first removes anything an earlier
        ' failed run left behind.
        TestSite.UseTestDatabase()
        CleanUp()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
        ' The test switches strict inventory on and off, and this shared setting is put back here.
        WebAppSettings.DisableStrictInventory = False
    End Sub

    Private Shared Sub CleanUp()
        ' Orders are deleted through a join on their OC- lines or OC- users before those lines and
        ' users go, because the join needs them; any leftover lines, the users and OC-LAMP are
        ' removed afterwards.
        Db.Execute("DELETE o FROM bvc_Order o JOIN bvc_LineItem l ON l.OrderID = o.ID WHERE l.ProductID LIKE 'OC-%'")
        Db.Execute("DELETE o FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName LIKE 'OC-%'")
        Db.Execute("DELETE FROM bvc_LineItem WHERE ProductID LIKE 'OC-%'")
        Db.Execute("DELETE FROM bvc_User WHERE UserName LIKE 'OC-%'")
        CatalogServices.Products.Delete("OC-LAMP")
    End Sub

    Private Shared Function LampStock() As Integer
        Return CatalogServices.Products.GetProduct("OC-LAMP").InventoryAvailableQty
    End Function

    <Fact>
    Public Sub IdenticalLinesMergeIntoTheFirstAndCleanUpDeletesOnlyTheUsersOtherCartsGivingBackTheirStock()
        WebAppSettings.DisableInventory = False
        WebAppSettings.DisableStrictInventory = False
        Dim ada As Integer = OrderServicesTests.NewUser("OC-ada")
        Dim current As Integer = OrderServicesTests.NewOrder(ada, False, "OC-BOOK:1", "OC-SONG:1", "OC-BOOK:2", "OC-BOOK:4")
        ' Giving the quantity-4 line a different description keeps it from merging with the other
        ' OC-BOOK lines.
        Db.Execute("UPDATE bvc_LineItem SET DisplayDescription = 'Red' WHERE OrderID = @p0 AND Quantity = 4", current)
        Dim o As Orders.Order = OrderServices.GetExistingOrder(current)
        OrderServices.MergeIdenticalItems(o)
        Assert.Equal("OC-BOOK:3=15.00,OC-SONG:1=5.00,OC-BOOK:4=20.00", OrderServicesTests.Lines(current))
        ' The Order object in memory is also reduced to the three merged lines.
        Assert.Equal(3, o.Items.Length)

        CatalogServices.Products.CreateNewProduct(New Catalog.Product With {.ID = "OC-LAMP", .ProductName = "Lamp", .SitePrice = 5D, .Status = Catalog.ProductStatus.Active})
        CatalogServices.ProductInventory.SetProductInventoryTo("OC-LAMP", 10)
        Dim old As Integer = OrderServicesTests.NewOrder(ada, False, "OC-LAMP:2")
        Dim placed As Integer = OrderServicesTests.NewOrder(ada, True, "OC-LAMP:1")
        Dim bobs As Integer = OrderServicesTests.NewOrder(OrderServicesTests.NewUser("OC-bob"), False, "OC-LAMP:3")
        Dim visitors As Integer = OrderServicesTests.NewOrder(0, False, "OC-LAMP:4")
        ' No such user, and visitors' carts belong to no user: nothing goes.
        OrderServices.OrderCleanUp.CleanUpOldCartsForUser("OC-nobody", 0)
        OrderServices.OrderCleanUp.CleanUpOldCartsForUserByUserID(0, 0)
        Assert.NotNull(OrderServices.GetExistingOrder(visitors))
        Assert.Equal(10, LampStock())

        OrderServices.OrderCleanUp.CleanUpOldCartsForUser("OC-ada", current)
        Assert.Null(OrderServices.GetExistingOrder(old))
        Assert.Equal("", OrderServicesTests.Lines(old))
        Assert.Equal(12, LampStock())
        Assert.Equal("OC-BOOK:3=15.00,OC-SONG:1=5.00,OC-BOOK:4=20.00|OC-LAMP:1=5.00|OC-LAMP:3=15.00|OC-LAMP:4=20.00", _
            OrderServicesTests.Lines(current) & "|" & OrderServicesTests.Lines(placed) & "|" & OrderServicesTests.Lines(bobs) & "|" & OrderServicesTests.Lines(visitors))

        ' Without strict inventory the cart took no stock, so none goes back.
        WebAppSettings.DisableStrictInventory = True
        old = OrderServicesTests.NewOrder(ada, False, "OC-LAMP:2")
        ' The by-user-id variant removes the new old cart in the same way, but stock stays at 12.
        OrderServices.OrderCleanUp.CleanUpOldCartsForUserByUserID(ada, current)
        Assert.Null(OrderServices.GetExistingOrder(old))
        Assert.Equal(12, LampStock())
    End Sub

End Class
