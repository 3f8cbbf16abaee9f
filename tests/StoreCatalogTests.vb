Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' The storefront's catalog and content pages over HTTP: category, product, search, content
''' pages, email a friend, the bug report and the feeds.
''' </summary>
Public Class StoreCatalogTests

    Private Shared Function NewProduct(ByVal id As String, ByVal name As String, ByVal price As Decimal) As Catalog.Product
        ' Products are written straight to the store's database, the one the site under test
        ' reads.
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        ' Any product left with this ID by an earlier run is removed first, so the create starts
        ' clean.
        Products.Delete(id)
        Return Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = name, .SitePrice = price, .ListPrice = price + 5D,
            .ShortDescription = "About " & name, .Status = Catalog.ProductStatus.Active, .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = 50})
    End Function

    Private Shared Sub DeleteProducts(ByVal prefix As String)
        ' IDs are matched by prefix through LIKE, so each test cleans up only its own products.
        For Each r As DataRow In TorriTra.IXNOTRO.DataLayer.Db.GetTable("SELECT ID FROM bvc_Product WHERE ID LIKE @p0", prefix & "%").Rows
            Products.Delete(r("ID").ToString)
        Next
    End Sub

    <Fact>
    Public Sub CategoryPageListsItsProductsInPagesAndSortsAndShowsSubCategories()
        For i As Integer = 1 To 3
            ' Three kites priced 10, 20 and 30.
            NewProduct("SC-" & i, "Sc Kite " & i, 10D * i)
        Next
        Dim c As Catalog.Category = Categories.CreateNewCategory("Sc Kites", 0)
        Dim stunt As Catalog.Category = Categories.CreateNewCategory("Sc Stunt Kites", c.ID)
        Try
            c.Description = "Kites of every kind."
            c.DisplayType = Catalog.CategoryDisplayType.Grid
            ' Two columns by one row puts two products on a page: kites 1 and 2 on page 1, kite 3
            ' alone on page 2.
            c.GridColumns = 2
            c.GridRows = 1
            Categories.UpdateCategory(c)
            For i As Integer = 1 To 3
                Categories.AddProductToCategory(c.ID, "SC-" & i)
            Next
            Dim b As New Browser
            b.Get("category.aspx?categoryID=" & c.ID)
            Assert.Contains("Kites of every kind.", b.Html)
            Assert.Contains("Sc Stunt Kites", b.Html)
            Assert.Contains("Sc Kite 1", b.Html)
            Assert.Contains("Sc Kite 2", b.Html)
            Assert.DoesNotContain("Sc Kite 3", b.Html)
            ' Lowercase parameter names (categoryid, startpage) are accepted too.
            Assert.Contains("Sc Kite 3", b.Get("category.aspx?categoryid=" & c.ID & "&startpage=2"))
            Assert.DoesNotContain("Sc Kite 1", b.Html)
            b.Get("category.aspx?categoryID=" & c.ID & "&startpage=1")
            ' The sort list is posted back through __EVENTTARGET; the plain GET that follows still
            ' shows the chosen order, so the choice outlives the postback.
            b.Post(Nothing, "__EVENTTARGET", "lstSort", "lstSort", "4")
            Dim html As String = b.Get("category.aspx?categoryID=" & c.ID & "&startpage=1")
            Assert.Contains("Sc Kite 3", html)
            ' After the sort, page 1 holds kites 3 and 2 in that order, and kite 1 moves to page
            ' 2.
            Assert.True(html.IndexOf("Sc Kite 3") < html.IndexOf("Sc Kite 2"))
            Assert.DoesNotContain("Sc Kite 1", html)
        Finally
            ' The subcategory is deleted before its parent.
            Categories.DeleteCategory(stunt.ID)
            Categories.DeleteCategory(c.ID)
            DeleteProducts("SC-")
        End Try
    End Sub

    <Fact>
    Public Sub ProductPageShowsSaleAndVolumePricesAndPutsTheChosenItemInCartAndWishList()
        NewProduct("SP-1", "Sp Box Kite", 20D)
        NewProduct("SP-REL", "Sp Kite String", 4D)
        Products.AddRelatedItemToProduct("SP-1", "SP-REL")
        ' At quantity 10 or more the price is 15, which the page shows as $15.00.
        ProductVolumeDiscounts.CreateNew("SP-1", 10, 15D)
        ProductImages.CreateNewProductImage(New Catalog.ProductImage With {.ProductID = "SP-1", .FileName = "images/blank.gif", .Caption = "Sp side view"})
        Dim colour As New Catalog.ProductChoice With {.PropertyName = "Sp Colour", .DisplayName = "Colour", .TypeCode = Catalog.ProductChoiceType.DropDownList}
        Products.AddProductChoice("SP-1", colour)
        ' Red adds 2 to the price and 1.5 to the cost of the line item.
        Dim red As New Catalog.ProductChoiceItem With {.ChoiceID = colour.ID, .DisplayText = "Red", .DisplayValue = "Red", .PriceAdjustment = 2D, .CostAdjustment = 1.5D}
        ProductChoicesItems.CreateNew(red)
        ProductInventory.CreateNew("SP-1", ProductChoices.GenerateInventoryKeyForItemIDs(red.ID), 5, "SP-1-RED")
        TestSite.Execute(TestSite.StoreConnection, "INSERT INTO bvc_Sale (SaleType, DiscountType, Amount, StartDate, EndDate) VALUES (1, 2, 3, NOW() - INTERVAL 1 DAY, NOW() + INTERVAL 1 DAY)")
        ' The highest ID is taken as the sale just inserted.
        Dim sale As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(MAX(ID) AS CHAR) FROM bvc_Sale")
        TestSite.Execute(TestSite.StoreConnection, "INSERT INTO bvc_SaleXProduct (SaleID, ProductID) VALUES (@p0, 'SP-1')", sale)
        ' Signing in gives the wish list a user; the check below expects UserID 1.
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        Try
            Dim html As String = b.Get("productinfo.aspx?ProductID=SP-1")
            Assert.Contains("Sp Box Kite", html)
            ' The search is limited to the lblSitePrice element, so $17.00 must be the shown
            ' price: 20 reduced while the sale runs.
            Assert.Contains("$17.00", Text.RegularExpressions.Regex.Match(html, "id=""lblSitePrice""[^>]*>[^<]*").Value)
            Assert.Contains("$15.00", html)
            Assert.Contains("Sp Kite String", html)
            Assert.Contains("EmailFriend.aspx?page=", html)
            Assert.Contains("ZoomImage.aspx?productID=SP-1", html)
            Assert.Contains("1 of 1", New Browser().Get("ZoomImage.aspx?productID=SP-1"))
            ' Redirects stay unfollowed from here on, so the add step's own response is what gets
            ' checked.
            b.FollowRedirects = False
            ' The choice field is named after the choice's ID and holds the item's ID.
            b.Post("btnAddButton", "Choice" & colour.ID, red.ID.ToString, "inQty", "2")
            Assert.EndsWith("cart.aspx", b.Url)
            ' The line item's price is the sale price plus the adjustment (17 + 2 = 19), its cost
            ' is the 1.5 adjustment, and its inventory key for this one item equals red's ID.
            Assert.Equal("2 " & red.ID & " 19.0000 1.5000", TestSite.Scalar(TestSite.StoreConnection, "SELECT CONCAT(Quantity, ' ', InventoryKey, ' ', SitePrice, ' ', SiteCost) FROM bvc_LineItem WHERE ProductID = 'SP-1'"))
            ' The page is fetched again so the wish-list post has a fresh form to submit.
            b.Get("productinfo.aspx?ProductID=SP-1")
            b.Post("WishListButton")
            Assert.Equal("1", TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(COUNT(*) AS CHAR) FROM bvc_WishList WHERE ProductID = 'SP-1' AND UserID = 1"))
        Finally
            ' Link rows are deleted before the sale, and line items and wish-list rows before the
            ' products they name.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_SaleXProduct WHERE SaleID = @p0", sale)
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Sale WHERE ID = @p0", sale)
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_LineItem WHERE ProductID = 'SP-1'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_WishList WHERE ProductID = 'SP-1'")
            DeleteProducts("SP-")
        End Try
    End Sub

    <Fact>
    Public Sub SearchBoxFindsProductsByKeywordAndPagesTheResults()
        ' Seventeen products numbered 10 to 26, so each name ends in two digits, as the regex
        ' expects.
        For i As Integer = 10 To 26
            NewProduct("SR-" & i, "Srch Lantern " & i, 5D)
        Next
        Try
            Dim b As New Browser
            b.Get("default.aspx")
            b.Post("btnSearchBox", "boxSearchBox", "Srch Lantern")
            Assert.Contains("search.aspx?Keyword=Srch+Lantern", b.Url)
            Dim firstPage As Integer = Text.RegularExpressions.Regex.Matches(b.Html, "Srch Lantern \d\d</a>").Count
            ' The first page must show some results but not all 17, which proves the results are
            ' paged.
            Assert.True(firstPage > 0 AndAlso firstPage < 17)
            ' The link to page 2 is taken from the HTML and decoded, because an href escapes & as
            ' &amp;.
            Dim pageTwo As String = Text.RegularExpressions.Regex.Match(b.Html, "href=""?([^"" >]*page=2[^"" >]*)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
            Dim secondPage As Integer = Text.RegularExpressions.Regex.Matches(b.Get(Net.WebUtility.HtmlDecode(pageTwo)), "Srch Lantern \d\d</a>").Count
            ' Together the two pages must cover all 17 products.
            Assert.Equal(17, firstPage + secondPage)
            Assert.DoesNotContain("Srch Lantern", b.Get("search.aspx?Keyword=nothing+like+it"))
        Finally
            DeleteProducts("SR-")
        End Try
    End Sub

    <Fact>
    Public Sub ContentPagesShowTheStoresTexts()
        TestSite.Execute(TestSite.StoreConnection, "INSERT INTO bvc_CustomPage (Name, Content) VALUES ('Our Story', '<p>Founded by kite fliers.</p>')")
        ' The highest ID is taken as the page just inserted.
        Dim id As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(MAX(ID) AS CHAR) FROM bvc_CustomPage")
        Try
            Dim b As New Browser
            Assert.Contains("Founded by kite fliers.", b.Get("custom.aspx?id=" & id))
            Assert.Contains("Our Story", b.Html)
            ' Each expected title is read from bvc_Policy, the first by SortOrder of the type
            ' queried, so the checks do not depend on seeded text.
            Dim privacy As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT Name FROM bvc_Policy WHERE PolicyType = 1 ORDER BY SortOrder LIMIT 1")
            Assert.Contains(privacy, b.Get("Privacy.aspx"))
            Dim terms As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT Name FROM bvc_Policy WHERE PolicyType = 9 ORDER BY SortOrder LIMIT 1")
            Assert.Contains(terms, b.Get("terms1.aspx"))
            Dim shipping As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT Name FROM bvc_Policy WHERE PolicyType = 3 ORDER BY SortOrder LIMIT 1")
            Assert.Contains(shipping, b.Get("PolicyPopup.aspx?Policy=Shipping"))
            Assert.Contains("Unknown policy type!", b.Get("PolicyPopup.aspx?Policy=Nonsense"))
            Assert.Contains("Card Security Code", b.Get("cvv.aspx"))
        Finally
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_CustomPage WHERE ID = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub EmailAFriendSendsTheLinkAndAsksForAMissingAddress()
        Dim b As New Browser
        b.Get("EmailFriend.aspx?page=http%3a%2f%2f127.0.0.1%3a8080%2fproductinfo.aspx%3fProductID%3dX")
        ' Any plain apostrophe is turned into &#39; so the check matches whether or not the page
        ' encodes it.
        Assert.Contains("Please enter your friend&#39;s email address.", b.Post("btnSend", "inEmail", "", "FromEmailField", "me@example.com").Replace("'", "&#39;"))
        ' The ticks make the address unique, so mail left by earlier runs cannot satisfy the
        ' search.
        Dim friendAddress As String = "friend" & DateTime.Now.Ticks & "@example.com"
        Assert.Contains("Message Sent!", b.Post("btnSend", "inEmail", friendAddress, "FromEmailField", "me@example.com"))
        Dim found As Boolean = False
        ' Every file in the mail drop folder is scanned for one holding both the friend's address
        ' and the decoded product link.
        For Each f As String In IO.Directory.GetFiles("/tmp/store-mail/new")
            Dim mail As String = IO.File.ReadAllText(f)
            If mail.Contains(friendAddress) AndAlso mail.Contains("productinfo.aspx?ProductID=X") Then found = True
        Next
        Assert.True(found)
    End Sub

    <Fact>
    Public Sub BugReportReachesTheServiceAndShowsTheDonePanel()
        Dim b As New Browser
        b.Get("BugReport.aspx")
        ' The ticks make the text unique, so an earlier report in the file cannot match.
        Dim text As String = "Kite tangled " & DateTime.Now.Ticks
        b.Post("send", "location", "productinfo.aspx", "description", text, "email", "me@example.com")
        Assert.Contains("pnlDone", b.Html)
        Assert.DoesNotContain("pnlForm", b.Html)
        ' The report is looked for in the file the stub service writes under its App_Data folder.
        Assert.Contains(text, IO.File.ReadAllText(IO.Path.Combine(TestSite.SrcPath, "..", "stubs", "services", "App_Data", "bugreports.txt")))
    End Sub

    <Fact>
    Public Sub FeedsListTheCatalogsProducts()
        ' The & in the name must come out escaped as &amp; in both feeds.
        NewProduct("FD-1", "Fd Windsock & Pole", 12.5D)
        Try
            Dim rss As String = New Browser().Get("rss092.aspx")
            Assert.Contains("Fd Windsock &amp; Pole", rss)
            Assert.Contains("productinfo.aspx?", rss)
            Dim deals As String = New Browser().Get("dealtime.aspx")
            Assert.Contains("Fd Windsock &amp; Pole", deals)
            Assert.Contains("12.50", deals)
            Dim x As New Xml.XmlDocument
            ' LoadXml throws unless the deal feed is well-formed XML, so parsing it is the check.
            x.LoadXml(deals)
        Finally
            DeleteProducts("FD-")
        End Try
    End Sub

End Class
