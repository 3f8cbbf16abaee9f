Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The content blocks: the home page columns, the category page and the product page admin over
''' HTTP as the store shows them, and the rules of the blocks' order within a column against the
''' test database. The page tests delete the blocks they add and put the column's order back.
''' </summary>
Public Class ContentBlocksTests

    ''' <summary>
    ''' The name of the clicked button of the grid row whose preview shows the text: the last
    ''' button of that name before it.
    ''' </summary>
    Private Shared Function RowButton(ByVal b As Browser, ByVal text As String, ByVal button As String) As String
        ' Only the markup before the first occurrence of the text is searched. If the text is
        ' missing, IndexOf gives -1 and Substring throws.
        Dim before As String = b.Html.Substring(0, b.Html.IndexOf(text))
        Dim names As MatchCollection = Regex.Matches(before, "name=""([^""]*\b" & button & ")""")
        ' The last matching name before the preview belongs to that row's button. With no match,
        ' the index is -1 and the lookup throws.
        Return names(names.Count - 1).Groups(1).Value
    End Function

    ''' <summary>
    ''' Adds an HTML rotator through the admin page and gives its starter item the text through the
    ''' item editor; returns the new block's ID.
    ''' </summary>
    Private Shared Function AddHtmlBlock(ByVal b As Browser, ByVal page As String, ByVal n As Integer, ByVal html As String) As Integer
        b.Get("BVAdmin/" & page)
        b.FollowRedirects = False
        ' The column's new button is posted with option 1 chosen in that column's list. With
        ' redirects off, b.Url is the editor address the page sends to, which carries the new
        ' block's ID.
        b.Post("btnNew" & n, "lstCol" & n, "1")
        b.FollowRedirects = True
        ' The block ID is taken from the editor URL. The regex expects lowercase "id=" followed by
        ' "&DOC=1".
        Dim id As Integer = CInt(Regex.Match(b.Url, "content_Homepage_EditBlock\.aspx\?id=(\d+)&DOC=1").Groups(1).Value)
        ' A new block comes with one starter item. Its ID is looked up so the item editor can be
        ' opened directly.
        Dim item As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(ID AS CHAR) FROM bvc_HomepageBlockItem WHERE BlockID = " & id)
        ' The item editor must show the starter placeholder before it is overwritten.
        Assert.Contains("Your HTML Goes Here</textarea>", b.Get("BVAdmin/content_Homepage_EditBlockItem.aspx?ID=" & item & "&BlockID=" & id & "&RURL=" & page))
        b.FollowRedirects = False
        b.Post("btnOKHtml", "HtmlField", html)
        b.FollowRedirects = True
        ' Saving the item returns to the block editor with the calling page as RURL, so
        ' AddHtmlBlock serves the category and product pages too.
        Assert.Contains("content_Homepage_EditBlock.aspx?ID=" & id & "&RURL=" & page, b.Url)
        Return id
    End Function

    <Fact>
    Public Sub HomePageBlockIsAddedWithItsItemMovedAndDeletedAsTheStoreShows()
        Db.ConnectionString = TestSite.StoreConnection
        ' Column 1's sort order is saved so that the Finally block can undo the Up move's
        ' reordering.
        Dim order As DataTable = Db.GetTable("SELECT ID, SortOrder FROM bvc_HomepageBlock WHERE ColumnNumber = 1")
        ' Any block with a larger ID than this was made by the test. COALESCE gives 0 on an empty
        ' table, so then every block counts as new.
        Dim lastID As Object = Db.Scalar("SELECT COALESCE(MAX(ID), 0) FROM bvc_HomepageBlock")
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        Try
            AddHtmlBlock(b, "content_Homepage.aspx", 1, "<p>Hp block one</p>")
            Dim home As String = New Browser().Get("default.aspx")
            ' A fresh browser sees the store as an anonymous visitor. The new block is appended
            ' after the existing welcome block.
            Assert.True(home.IndexOf("Welcome to our store") < home.IndexOf("Hp block one"))

            b.Get("BVAdmin/content_Homepage.aspx")
            ' Up is clicked on the new block's row. It must then come first in both the admin grid
            ' and the store page.
            b.Post(RowButton(b, "Hp block one", "btnUp"))
            Assert.True(b.Html.IndexOf("Hp block one") < b.Html.IndexOf("Welcome to our store"))
            home = New Browser().Get("default.aspx")
            Assert.True(home.IndexOf("Hp block one") < home.IndexOf("Welcome to our store"))

            b.Post(RowButton(b, "Hp block one", "btnDelete"))
            Assert.DoesNotContain("Hp block one", b.Html)
            Assert.DoesNotContain("Hp block one", New Browser().Get("default.aspx"))
        Finally
            ' Blocks are removed through HomepageBlocks.Delete rather than SQL, so their items go
            ' with them.
            For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_HomepageBlock WHERE ID > @p0", lastID).Rows
                HomepageBlocks.Delete(CInt(r("ID")))
            Next
            For Each r As DataRow In order.Rows
                ' The saved sort order is written back, since the move changed the existing
                ' block's position.
                Db.Execute("UPDATE bvc_HomepageBlock SET SortOrder = @p0 WHERE ID = @p1", r("SortOrder"), r("ID"))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub CategoryPageAndProductPageBlocksAreShownOnTheirStorePages()
        Db.ConnectionString = TestSite.StoreConnection
        Dim lastID As Object = Db.Scalar("SELECT COALESCE(MAX(ID), 0) FROM bvc_HomepageBlock")
        Products.Delete("HP-PAGE-1")
        Products.CreateNewProduct(New Catalog.Product With {.ID = "HP-PAGE-1", .ProductName = "Hp Page Lamp", .Status = Catalog.ProductStatus.Active})
        Dim c As Catalog.Category = Categories.CreateNewCategory("Hp Page Lamps", 0)
        Try
            Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
            AddHtmlBlock(b, "content_CategoryPage.aspx", 1, "<p>Hp category note</p>")
            AddHtmlBlock(b, "content_ProductPage.aspx", 1, "<p>Hp product note</p>")
            Assert.Contains("Hp category note", b.Get("BVAdmin/content_CategoryPage.aspx"))
            Assert.Contains("Hp product note", b.Get("BVAdmin/content_ProductPage.aspx"))

            Dim shop As New Browser
            ' Each note appears only on its own page type. The category page must not show the
            ' product note, and the product page must not show the category note.
            Assert.Contains("Hp category note", shop.Get("category.aspx?categoryID=" & c.ID))
            Assert.DoesNotContain("Hp product note", shop.Html)
            Assert.Contains("Hp product note", shop.Get("productinfo.aspx?productID=HP-PAGE-1"))
            Assert.DoesNotContain("Hp category note", shop.Html)
        Finally
            For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_HomepageBlock WHERE ID > @p0", lastID).Rows
                HomepageBlocks.Delete(CInt(r("ID")))
            Next
            ' The category and product created for this test are deleted even if an assertion
            ' fails.
            Categories.DeleteCategory(c.ID)
            Products.Delete("HP-PAGE-1")
        End Try
    End Sub

    <Fact>
    Public Sub BlocksMoveOnlyWithinTheirColumnAndStopAtTheEnds()
        TestSite.UseTestDatabase()
        ' Columns 4 and 5 are emptied first, so GetByColumn returns only the blocks made here.
        Db.Execute("DELETE FROM bvc_HomepageBlock WHERE ColumnNumber IN (4, 5)")
        Dim ids As New List(Of Integer)
        For Each col As Integer In New Integer() {4, 4, 4, 5}
            Dim nb As New Content.HomepageBlock With {.ColumnNumber = col, .BlockType = Content.HomepageBlockType.HtmlRotator}
            ' CreateNew fills in nb.ID, which is read right after.
            Assert.True(HomepageBlocks.CreateNew(nb))
            ids.Add(nb.ID)
        Next
        Dim a As Integer = ids(0), b As Integer = ids(1), c As Integer = ids(2), other As Integer = ids(3)
        ' Each column is rendered as letters for blocks a, b and c, and "o" for any other. For
        ' example, "a,c,b" means c moved above b.
        Dim column As Func(Of Integer, String) = Function(n) String.Join(",", HomepageBlocks.GetByColumn(n).Select(Function(x) If(x.ID = a, "a", If(x.ID = b, "b", If(x.ID = c, "c", "o")))))
        Assert.Equal("a,b,c", column(4))

        ' Moving the top block up or the bottom block down fails. So does naming a column the
        ' block is not in, and the order is unchanged.
        Assert.False(HomepageBlocks.MoveUp(a, 4))
        Assert.False(HomepageBlocks.MoveDown(c, 4))
        Assert.False(HomepageBlocks.MoveUp(other, 4))
        Assert.False(HomepageBlocks.MoveDown(b, 5))
        Assert.Equal("a,b,c", column(4))
        Assert.Equal("o", column(5))

        ' A successful move swaps the block with its neighbour. c rises above b, then a drops
        ' below c.
        Assert.True(HomepageBlocks.MoveUp(c, 4))
        Assert.Equal("a,c,b", column(4))
        Assert.True(HomepageBlocks.MoveDown(a, 4))
        Assert.Equal("c,a,b", column(4))
        ' The only block in a column cannot move.
        Assert.False(HomepageBlocks.MoveUp(other, 5))
        Assert.Equal("o", column(5))

        Dim item As New Content.HomepageBlockItem With {.ItemContent = "x"}
        HomepageBlocks.AddItemToBlock(item, a)
        Assert.True(HomepageBlocks.Delete(a))
        Assert.Equal("c,b", column(4))
        ' Deleting a block also deletes its items.
        Assert.Null(HomepageBlockItems.GetByID(item.ID))
        Dim d As New Content.HomepageBlock With {.ColumnNumber = 4}
        HomepageBlocks.CreateNew(d)
        ' A block created after the delete goes to the end of column 4, behind c and b.
        Assert.Equal(d.ID, HomepageBlocks.GetByColumn(4).Last.ID)
    End Sub

End Class
