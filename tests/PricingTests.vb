Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' The price rules of the store's product pages and the cart line they add, run against the
''' test database: sales, volume price tiers, and lines of the same item and inventory key.
''' </summary>
Public Class PricingTests

    ''' <summary>
    ''' Deletes any row with this ID first, so a rerun starts from a fresh product. The cost given
    ''' here is the floor that the sale checks compare a sale price against.
    ''' </summary>
    Private Shared Function NewProduct(ByVal id As String, ByVal price As Decimal, ByVal cost As Decimal) As Catalog.Product
        Products.Delete(id)
        Return Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = id, .SitePrice = price, .SiteCost = cost, .Status = Catalog.ProductStatus.Active})
    End Function

    ''' <summary>
    ''' Inserts a sale of DiscountType 2 for amountOff that started two days ago and ends
    ''' daysFromNow days from now, so a negative value gives a sale that has already ended. It
    ''' returns the highest sale ID as text, which is taken to be the row just inserted.
    ''' </summary>
    Private Shared Function NewSale(ByVal saleType As Integer, ByVal amountOff As Decimal, ByVal daysFromNow As Integer, ByVal belowCost As Integer) As String
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_Sale (SaleType, DiscountType, Amount, AllowSaleBelowCost, StartDate, EndDate) VALUES (@p0, 2, @p1, @p2, NOW() - INTERVAL 2 DAY, NOW() + INTERVAL @p3 DAY)", saleType, amountOff, belowCost, daysFromNow)
        Return TestSite.Scalar(TestSite.TestConnection, "SELECT CAST(MAX(ID) AS CHAR) FROM bvc_Sale")
    End Function

    ''' <summary>
    ''' Reads the product fresh and runs the pricing pipeline on it. The pipeline leaves the
    ''' computed price in SitePrice, so each call reflects the sales in the database at that moment.
    ''' </summary>
    Private Shared Function PriceOf(ByVal id As String) As Decimal
        Dim p As Catalog.Product = Products.GetProduct(id)
        Pipelines.ProductPricingPipeline.Run(p)
        Return p.SitePrice
    End Function

    <Fact>
    Public Sub RunningSalesGiveTheLowestPriceButNotBelowCostUnlessAllowed()
        TestSite.UseTestDatabase()
        ' Clears every sale so that sales left by earlier runs cannot lower the prices checked
        ' below.
        TestSite.Execute(TestSite.TestConnection, "DELETE FROM bvc_Sale")
        NewProduct("PR-1", 20D, 16D)
        NewProduct("PR-2", 20D, 0D)
        Dim c As Catalog.Category = Categories.CreateNewCategory("Pricing", 0)
        Categories.AddProductToCategory(c.ID, "PR-1")
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_SaleXProduct (SaleID, ProductID) VALUES (@p0, 'PR-1')", NewSale(1, 3D, 1, 0))
        ' The product-linked sale of 3 off gives 20 - 3 = 17. PR-2 is not linked to that sale and
        ' keeps 20.
        Assert.Equal(17D, PriceOf("PR-1"))
        Assert.Equal(20D, PriceOf("PR-2"))
        ' This sale of 10 off would give 10 and may go below cost, but it ended a day ago
        ' (daysFromNow = -1), so the price stays 17.
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_SaleXProduct (SaleID, ProductID) VALUES (@p0, 'PR-1')", NewSale(1, 10D, -1, 1))
        Assert.Equal(17D, PriceOf("PR-1"))
        Dim categorySale As String = NewSale(2, 6D, 1, 0)
        TestSite.Execute(TestSite.TestConnection, "INSERT INTO bvc_SaleXCategory (SaleID, CategoryID) VALUES (@p0, @p1)", categorySale, c.ID)
        ' The category sale of 6 off gives 20 - 6 = 14, which is below the cost of 16. Because
        ' below-cost is not allowed, the price is held at 16.
        Assert.Equal(16D, PriceOf("PR-1"))
        TestSite.Execute(TestSite.TestConnection, "UPDATE bvc_Sale SET AllowSaleBelowCost = 1 WHERE ID = @p0", categorySale)
        ' Once the category sale may go below cost, 14 is the lowest running price and wins.
        Assert.Equal(14D, PriceOf("PR-1"))
        Assert.Equal(20D, PriceOf("PR-2"))
        ' A type 0 sale of 1 off, linked to no product or category, still takes PR-2 from 20 to
        ' 19.
        NewSale(0, 1D, 1, 0)
        Assert.Equal(19D, PriceOf("PR-2"))
        TestSite.Execute(TestSite.TestConnection, "DELETE FROM bvc_Sale")
    End Sub

    <Fact>
    Public Sub VolumePriceIsTheTierOfTheLargestQuantityReached()
        TestSite.UseTestDatabase()
        NewProduct("PR-VOL", 20D, 0D)
        ' The tiers are created out of order: 12 from 20 units and 15 from 10 units. Lookups must
        ' pick by quantity, not by insertion order.
        ProductVolumeDiscounts.CreateNew("PR-VOL", 20, 12D)
        ProductVolumeDiscounts.CreateNew("PR-VOL", 10, 15D)
        ' 9 units is below the lowest tier, so no row comes back. 10 units reaches only the 15
        ' tier. 25 units reaches both tiers, and the tier with the larger quantity (12) wins.
        Assert.Equal(0, ProductVolumeDiscounts.GetByQtyForProduct(9, "PR-VOL").Tables(0).Rows.Count)
        Assert.Equal(15D, CDec(ProductVolumeDiscounts.GetByQtyForProduct(10, "PR-VOL").Tables(0).Rows(0)("Price")))
        Assert.Equal(12D, CDec(ProductVolumeDiscounts.GetByQtyForProduct(25, "PR-VOL").Tables(0).Rows(0)("Price")))
    End Sub

    <Fact>
    Public Sub CartAddsTheSameItemAndKeyToOneLineAndTakesTheKeysStock()
        TestSite.UseTestDatabase()
        ' Inventory tracking and strict inventory are both on, so adding to the cart takes stock
        ' from the line's inventory key.
        WebAppSettings.DisableInventory = False
        WebAppSettings.DisableStrictInventory = False
        NewProduct("PR-CART", 20D, 0D)
        ProductInventory.CreateNew("PR-CART", "7", 10, "")
        ProductInventory.CreateNew("PR-CART", "8", 10, "")
        ' A bare order row is enough to give the cart an ID that the lines can hang on.
        Dim orderID As Integer = TorriTra.IXNOTRO.DataLayer.Db.Insert("INSERT INTO bvc_Order (LastUpdated) VALUES (NOW())")
        ' Adds 2 units three times. The two adds for key 7 must merge into one line of 4, and key
        ' 8 gets its own line of 2.
        For Each key As String In New String() {"7", "7", "8"}
            OrderServices.AddItemToCart(New Orders.OrderItem With {.ProductID = "PR-CART", .InventoryKey = key, .Qty = 2, .SitePrice = 20D, .DisplayDescription = "Colour " & key}, orderID)
        Next
        ' GROUP_CONCAT ordered by key turns the lines into "key:qty" pairs, so the expected text
        ' is "7:4,8:2".
        Assert.Equal("7:4,8:2", TestSite.Scalar(TestSite.TestConnection, "SELECT GROUP_CONCAT(CONCAT(InventoryKey, ':', Quantity) ORDER BY InventoryKey) FROM bvc_LineItem WHERE OrderID = " & orderID))
        Dim keys() As Catalog.ProductInventoryKey = ProductInventory.GetInventoryForProduct("PR-CART")
        ' Each key started at 10, so key 7 drops by 4 to 6 and key 8 drops by 2 to 8.
        Assert.Equal(6, Array.Find(keys, Function(k) k.InventoryKey = "7").Qty)
        Assert.Equal(8, Array.Find(keys, Function(k) k.InventoryKey = "8").Qty)
    End Sub

End Class
