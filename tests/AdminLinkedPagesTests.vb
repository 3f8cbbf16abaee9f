Imports System.Linq
Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The admin pages that other admin pages link to, over HTTP against the running store: a tax
''' rate's editor, a content block's editor, sending to a mailing list, a dashboard headline, and
''' the plug-ins the admin menus list. Each test removes its rates ("TX" postal code), products and
''' shopper ("tx-"/"HB-"), blocks, lists ("Qs ...") and plug-in files when it ends.
''' </summary>
Public Class AdminLinkedPagesTests
    Implements IDisposable

    ''' <summary>
    ''' Only the tax test signs in with this shopper account, and Cleanup removes its orders, line
    ''' items, addresses and the account itself.
    ''' </summary>
    Private Const Shopper As String = "tx-buyer@store.example"
    Private ReadOnly _b As Browser
    ''' <summary>
    ''' Holds the highest homepage block ID that existed before the test. Dispose deletes every
    ''' block above it, so blocks a test adds go away and older ones stay. On an empty table
    ''' COALESCE gives 0, and then every block counts as new.
    ''' </summary>
    Private ReadOnly _lastBlock As Object

    Public Sub New()
        Db.ConnectionString = TestSite.StoreConnection
        _lastBlock = Db.Scalar("SELECT COALESCE(MAX(ID), 0) FROM bvc_HomepageBlock")
        ' Cleanup also runs before each test, so rows left by an earlier run that stopped halfway
        ' cannot upset the tax count or clash with fixed product IDs.
        Cleanup()
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.ConnectionString = TestSite.StoreConnection
        ' Blocks are removed through HomepageBlocks.Delete, not plain SQL, so whatever that method
        ' does beyond the row happens as well.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_HomepageBlock WHERE ID > @p0", _lastBlock).Rows
            HomepageBlocks.Delete(CInt(r("ID")))
        Next
        Cleanup()
    End Sub

    Private Shared Sub Cleanup()
        ' 62799 is the postal code the tax test saves its rate under.
        Db.Execute("DELETE FROM bvc_Tax WHERE PostalCode = '62799'")
        ' Each order's line items are deleted before the order, and orders and addresses before
        ' the user, so no row is left pointing at a deleted order or user.
        For Each r As DataRow In Db.GetTable("SELECT o.ID FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName = @p0", Shopper).Rows
            Db.Execute("DELETE FROM bvc_LineItem WHERE OrderID = @p0", r("ID"))
            Db.Execute("DELETE FROM bvc_Order WHERE ID = @p0", r("ID"))
        Next
        Db.Execute("DELETE FROM bvc_UserAddress WHERE UserID IN (SELECT ID FROM bvc_User WHERE UserName = @p0)", Shopper)
        MembershipServices.DeleteUser(Shopper)
        ' These are the fixed IDs that NewProduct creates in the tax and homepage-block tests.
        For Each id As String In New String() {"TX-LAMP", "HB-ONE", "HB-TWO"}
            Products.Delete(id)
        Next
        ' The mailing-list test names its lists with a "Qs " prefix so this pattern finds only
        ' those lists.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_MailingList WHERE Name LIKE 'Qs %'").Rows
            ContactServices.MailingLists.DeleteList(CInt(r("ID")))
        Next
    End Sub

    Private Shared Sub NewProduct(ByVal id As String, ByVal name As String)
        ' The product is active and in stock at 20.00, so the shopper can add it to the cart and a
        ' keyword search can find it.
        Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = name, .SitePrice = 20D, .ShippingWeight = 1D,
            .Status = Catalog.ProductStatus.Active, .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = 50})
    End Sub

    <Fact>
    Public Sub NewTaxRateIsSavedAndChargedAtCheckoutAndACancelledOneIsRemoved()
        ' The Illinois region ID serves both as the admin region choice and as the checkout state.
        Dim illinois As String = CStr(Db.Scalar("SELECT ID FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'"))
        ' The count is kept as a string and compared after Cancel, to show that Cancel on a new
        ' rate adds no row.
        Dim rates As String = CStr(Db.Scalar("SELECT COUNT(*) FROM bvc_Tax"))
        _b.Get("BVAdmin/configuration_taxes.aspx")
        _b.Post("btnAddTax")
        Assert.Contains("configuration_taxes_edit.aspx?mode=new&id=", _b.Url)
        _b.Post("btnCancel")
        Assert.EndsWith("configuration_taxes.aspx", _b.Url)
        Assert.Equal(rates, CStr(Db.Scalar("SELECT COUNT(*) FROM bvc_Tax")))

        _b.Post("btnAddTax")
        _b.Post("btnSave", "lstRegion", illinois, "PostalCodeField", "62799", "RateField", "7.25")
        Assert.EndsWith("configuration_taxes.aspx", _b.Url)
        ' Whitespace is collapsed first because "." does not match line breaks by default, so the
        ' pattern can span what were separate table cells on different lines.
        Assert.Matches("Illinois</span>.*62799</span>.*7\.25", Regex.Replace(_b.Html, "\s+", " "))

        NewProduct("TX-LAMP", "Tx Lamp")
        MembershipServices.CreateUser(Shopper, "tx-pass-1", Shopper, "Ada", "Lovelace")
        Dim shop As New Browser
        shop.Get("login.aspx")
        shop.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", Shopper, "LoginControl1$inPassword", "tx-pass-1")
        shop.Get("productinfo.aspx?ProductID=TX-LAMP")
        shop.Post("btnAddButton", "inQty", "1")
        shop.Post("btnCheckout")
        shop.Post("ContinueButton", "FirstAddressControl$lstCountry", "en-US", "FirstAddressControl$firstNameField", "Ada", "FirstAddressControl$lastNameField", "Lovelace",
            "FirstAddressControl$address1Field", "12 Elm St", "FirstAddressControl$cityField", "Springfield", "FirstAddressControl$lstState", illinois,
            "FirstAddressControl$postalCodeField", "62799")
        Assert.EndsWith("Checkout_Shipping.aspx", shop.Url)
        ' 7.25% of one lamp at 20.00 gives 20 × 0.0725 = 1.45, so tax is already on the order once
        ' the Illinois address with the rate's postal code is posted.
        Assert.Equal(1.45D, CDec(Db.Scalar("SELECT o.TaxTotal FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName = @p0", Shopper)))
    End Sub

    <Fact>
    Public Sub ProductGridBlockIsGivenTwoProductsAndShownOnTheHomePage()
        NewProduct("HB-ONE", "Hb Lantern One")
        NewProduct("HB-TWO", "Hb Lantern Two")
        _b.Get("BVAdmin/content_Homepage.aspx")
        _b.Post("btnNew3", "lstCol3", "4")
        Assert.Matches("content_Homepage_EditBlock\.aspx\?id=\d+&DOC=1$", _b.Url)
        _b.Post("btnAddItem")
        Assert.Contains("content_Homepage_EditBlockItem.aspx?ID=", _b.Url)
        _b.Post("btnFind", "KeywordField", "Hb Lantern")
        Dim picks As New List(Of String)
        ' Each RowSelector checkbox name is paired with "on" to form name/value pairs for Post.
        ' Four entries means exactly two rows were found, one for each HB product.
        For Each m As Match In Regex.Matches(_b.Html, "name=""([^""]*RowSelector)""")
            picks.Add(m.Groups(1).Value) : picks.Add("on")
        Next
        Assert.Equal(4, picks.Count)
        _b.Post("btnOKProduct", picks.ToArray)
        Assert.Contains("HB-ONE", _b.Html)
        Assert.Contains("HB-TWO", _b.Html)
        _b.Post("btnSave", "ColumnsField", "2")
        Assert.EndsWith("content_Homepage.aspx", _b.Url)
        ' A fresh Browser has no sign-in, so this checks the home page as an anonymous visitor
        ' sees it.
        Dim home As String = New Browser().Get("default.aspx")
        Assert.Contains("Hb Lantern One", home)
        Assert.Contains("Hb Lantern Two", home)

        ' A block just added shows its type by its name in the Add Block list; cancelled, it is removed.
        Assert.Contains(">Category Grid</span>", _b.Post("btnNew3", "lstCol3", "2"))
        ' The new block's ID is read from the editor URL so the test can confirm that Cancel
        ' deleted that same block.
        Dim id As String = Regex.Match(_b.Url, "id=(\d+)").Groups(1).Value
        _b.Post("btnCancel")
        Assert.EndsWith("content_Homepage.aspx", _b.Url)
        Assert.Null(HomepageBlocks.GetByID(id))
    End Sub

    <Fact>
    Public Sub MailingListIsSentToEachMemberAndABlankSubjectIsRefused()
        ContactServices.MailingLists.CreateNewList("Qs Send", 0)
        Dim list As Integer = CInt(Db.Scalar("SELECT ID FROM bvc_MailingList WHERE Name = 'Qs Send'"))
        ContactServices.MailingLists.AddMember(list, "qs-one@store.example")
        ContactServices.MailingLists.AddMember(list, "qs-two@store.example")
        ' The GUID makes the subject unique, so only mails from this run match among the files
        ' that build up in the mail folder.
        Dim subject As String = "Qs news " & Guid.NewGuid.ToString("N")
        _b.Get("BVAdmin/people_MailingLists_Send.aspx?editID=" & list)
        ' SubjectField is left out here on purpose, and the page must refuse to send.
        Assert.Contains("Please enter a subject", _b.Post("btnSend", "FromField", "shop@store.example", "BodyField", "Hello"))
        Assert.Contains("2 message(s) sent", _b.Post("btnSend", "FromField", "shop@store.example", "SubjectField", subject, "BodyField", "Hello"))
        ' Every file in the mail folder is read, and only those carrying this run's subject are
        ' kept.
        Dim mails = IO.Directory.GetFiles("/tmp/store-mail/new").Select(Function(f) IO.File.ReadAllText(f)).Where(Function(t) t.Contains(subject)).ToList
        Assert.Equal(2, mails.Count)
        ' Assert.Single checks that each member got exactly one message, not that two went to one
        ' address.
        Assert.Single(mails, Function(t) t.Contains("To: qs-one@store.example"))
        Assert.Single(mails, Function(t) t.Contains("To: qs-two@store.example"))
    End Sub

    <Fact>
    Public Sub DashboardHeadlineOpensWithItsDescriptionAndDate()
        ' The test relies on headline 2 already being in the store's data, with the description
        ' and date checked below.
        Assert.Contains("HeadlinePopup.aspx?id=2", _b.Get("BVAdmin/admindefault.aspx"))
        Dim html As String = _b.Get("BVAdmin/HeadlinePopup.aspx?id=2")
        Assert.Contains("Holiday shipping cut-off dates", html)
        Assert.Contains("Check your shipping settings before the holiday rush.", html)
        Assert.Contains("November 15, 2026", html)
    End Sub

    ''' <summary>
    ''' A plug-in dropped in each folder its page loads from is listed in that admin menu and loads.
    ''' </summary>
    <Fact>
    Public Sub PluginInItsPagesFolderIsListedInItsMenu()
        For Each c As String() In {New String() {"content", "content_Homepage.aspx", "PluginContent.aspx"},
                                   New String() {"orders", "Orders_Default.aspx", "PluginOrders.aspx"},
                                   New String() {"people", "people_Users.aspx", "PluginPeople.aspx"}}
            Dim folder As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin", c(0))
            ' The folder is noted as new or existing so the Finally block deletes the whole folder
            ' only if this test created it, and otherwise removes only the test file.
            Dim made As Boolean = Not IO.Directory.Exists(folder)
            IO.Directory.CreateDirectory(folder)
            ' A minimal user control whose text names its folder, so the page it loads on can be
            ' checked.
            IO.File.WriteAllText(IO.Path.Combine(folder, "Qx_Menu_Test.ascx"), "<%@ Control %>Qx plugin of " & c(0))
            Try
                ' The file name shows in the menu with underscores as spaces and no extension,
                ' linked to the folder's plug-in page through the module parameter.
                Assert.Contains(c(2) & "?module=Qx_Menu_Test.ascx""><span>Qx Menu Test", _b.Get("BVAdmin/" & c(1)))
                Assert.Contains("Qx plugin of " & c(0), _b.Get("BVAdmin/" & c(2) & "?module=Qx_Menu_Test.ascx"))
            Finally
                If made Then IO.Directory.Delete(folder, True) Else IO.File.Delete(IO.Path.Combine(folder, "Qx_Menu_Test.ascx"))
            End Try
        Next
    End Sub

End Class
