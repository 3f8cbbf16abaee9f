Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The order rules the web services add, run against the test database: merging a user's carts
''' into one order and giving an order the download keys of its files. The test's users, orders
''' and files are named "OS-..." and removed.
''' </summary>
Public Class OrderServicesTests
    Implements IDisposable

    Public Sub New()
        TestSite.UseTestDatabase()
        CleanUp()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CleanUp()
    End Sub

    Private Shared Sub CleanUp()
        Db.Execute("DELETE l FROM bvc_LineItem l JOIN bvc_Order o ON o.ID = l.OrderID JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName LIKE 'OS-%'")
        Db.Execute("DELETE o FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName LIKE 'OS-%'")
        Db.Execute("DELETE FROM bvc_User WHERE UserName LIKE 'OS-%'")
        Db.Execute("DELETE d FROM bvc_ProductFileDownload d JOIN bvc_ProductFile f ON f.ID = d.FileID WHERE f.ProductID LIKE 'OS-%'")
        Db.Execute("DELETE FROM bvc_ProductFile WHERE ProductID LIKE 'OS-%'")
    End Sub

    Friend Shared Function NewUser(ByVal name As String) As Integer
        Return Db.Insert("INSERT INTO bvc_User (UserName, CreationDate) VALUES (@p0, NOW())", name)
    End Function

    ''' <summary>
    ''' A cart (or, placed, an order) of the user holding one $5 line per "product:quantity".
    ''' </summary>
    Friend Shared Function NewOrder(ByVal userID As Integer, ByVal placed As Boolean, ByVal ParamArray lines() As String) As Integer
        Dim id As Integer = Db.Insert("INSERT INTO bvc_Order (UserID, IsPlaced, LastUpdated) VALUES (@p0, @p1, NOW())", userID, If(placed, 1, 0))
        For Each line As String In lines
            OrdersAdminTests.AddLine(id, line.Split(":"c)(0), "Item", CInt(line.Split(":"c)(1)), 5D)
        Next
        Return id
    End Function

    Friend Shared Function Lines(ByVal orderID As Integer) As String
        Return Db.Scalar("SELECT GROUP_CONCAT(CONCAT(ProductID, ':', Quantity, '=', CAST(LineTotal AS DECIMAL(9,2))) ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0", orderID) & ""
    End Function

    <Fact>
    Public Sub MergeCartsMovesTheUsersOtherCartsAndDownloadKeysGiveTheOrdersFiles()
        Dim ada As Integer = NewUser("OS-ada")
        Dim target As Integer = NewOrder(ada, False, "OS-BOOK:1")
        Dim older As Integer = NewOrder(ada, False, "OS-BOOK:2", "OS-SONG:1")
        Dim placed As Integer = NewOrder(ada, True, "OS-LAMP:1")
        Dim othersCart As Integer = NewOrder(NewUser("OS-bob"), False, "OS-LAMP:4")

        OrderServices.MergeCarts("OS-ada", target)
        Assert.Equal("OS-BOOK:3=15.00,OS-SONG:1=5.00", Lines(target))
        Assert.Null(OrderServices.GetExistingOrder(older))
        Assert.Equal("OS-LAMP:1=5.00", Lines(placed))
        Assert.Equal("OS-LAMP:4=20.00", Lines(othersCart))

        ' Only the song has a file: the lamp order gets no key, the merged cart one that keeps.
        CatalogServices.Files.AddNewFileDownload("OS-SONG", 0, 0, "song.mp3", "Song")
        Dim lampOrder As Orders.Order = OrderServices.GetExistingOrder(placed)
        Assert.True(OrderServices.GenerateDownloadKeysForOrder(lampOrder))
        Assert.Equal("", lampOrder.DownloadKey & OrderServices.GetExistingOrder(placed).DownloadKey)
        Dim o As Orders.Order = OrderServices.GetExistingOrder(target)
        Assert.True(OrderServices.GenerateDownloadKeysForOrder(o))
        Dim key As String = o.DownloadKey
        Assert.NotEqual("", key)
        Assert.True(OrderServices.GenerateDownloadKeysForOrder(o))
        Assert.Equal(key, OrderServices.GetExistingOrder(target).DownloadKey)
        Dim files As DataTable = CatalogServices.Files.GetFilesForDownloadKey(key)
        Assert.Equal("1 song.mp3", files.Rows.Count & " " & CStr(files.Rows(0)("FileName")))
        Assert.False(OrderServices.GenerateDownloadKeysForOrder(New Orders.Order))
    End Sub

End Class
