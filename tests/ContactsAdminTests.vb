Imports System.Linq
Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ContactServices
Imports TorriTra.IXNOTRO.Core.DiscountingServices

''' <summary>
''' The people admin's contact pages over HTTP (vendors, manufacturers, mailing lists, pricing
''' levels and the level price in the store), then the rules they rest on against the test
''' database: letter ranges and counts, mailing list membership, pricing level prices.
''' </summary>
Public Class ContactsAdminTests

    ''' <summary>
    ''' Reads a single value from the store's live database, not the separate test database. The
    ''' page tests use it to check what the admin pages wrote.
    ''' </summary>
    Private Shared Function Value(ByVal sql As String) As String
        Return TestSite.Scalar(TestSite.StoreConnection, sql)
    End Function

    ''' <summary>
    ''' The __doPostBack target of the link with the text in the grid row that shows rowText.
    ''' </summary>
    Friend Shared Function RowLink(ByVal b As Browser, ByVal rowText As String, ByVal linkText As String) As String
        ' The pattern starts at rowText and lazily scans forward without crossing a closing tr
        ' tag. It reaches a __doPostBack call whose quotes may be plain or HTML-encoded as &#39;,
        ' and captures its first argument. It then requires that call's anchor to end in linkText.
        ' When nothing matches, Groups(1).Value is an empty string, so the later post carries an
        ' empty event target.
        Return Regex.Match(b.Html, Regex.Escape(rowText) & "(?:(?!</tr>).)*?__doPostBack\((?:'|&#39;)([^'&]*)(?:'|&#39;)[^>]*>" & linkText & "<", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>
    ''' Creates a contact on the page's create page, finds it under its letter, edits its name and
    ''' address and deletes it from the list.
    ''' </summary>
    Private Shared Sub ContactIsCreatedListedByLetterEditedAndDeleted(ByVal page As String, ByVal table As String, ByVal noun As String)
        ' Each call signs in anew, so every contact page test runs in its own admin session.
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        Try
            b.Get("BVAdmin/" & page & ".aspx")
            b.Post("AddUserButton")
            ' The create button does not save anything itself. It moves the browser to the page's
            ' _Create page, and the next post fills that form.
            Assert.EndsWith(page & "_Create.aspx", b.Url)
            b.Post("btnCreateAccount", "CompanyName", "Qx Test Co", "EmailAddress", "qx@test.example", "cityField", "Springfield")
            Assert.EndsWith(page & ".aspx", b.Url)
            ' The database row confirms the create page stored the city under the company name
            ' that was posted.
            Assert.Contains("Springfield", Value("SELECT City FROM " & table & " WHERE DisplayName = 'Qx Test Co'"))
            ' The count of Q names is taken from the database after the insert. Earlier leftovers
            ' or other Q contacts are included, so the page's "N noun found" text must agree
            ' whatever else is in the table.
            Dim inQ As String = Value("SELECT CAST(COUNT(*) AS CHAR) FROM " & table & " WHERE DisplayName LIKE 'Q%'")
            b.Get("BVAdmin/" & page & ".aspx?StartCharacter=Q&EndCharacter=Q")
            Assert.Contains(inQ & " " & noun & " found", b.Html)
            ' The letter bar must offer a link for Q.
            Assert.Matches("<a id=""lnkQ"" href=", b.Html)
            ' Only the first table element through the last closing table tag is searched. A Q
            ' name must not appear in the R listing, though it may appear elsewhere on the page.
            Assert.DoesNotContain("Qx Test Co", New Regex("<table.*</table>", RegexOptions.Singleline).Match(b.Get("BVAdmin/" & page & ".aspx?StartCharacter=R&EndCharacter=R")).Value)
            b.Get("BVAdmin/" & page & ".aspx?StartCharacter=Q&EndCharacter=Q")
            ' Clicking a grid link is reproduced as a postback with __EVENTTARGET set to the
            ' target found in the new contact's row.
            b.Post(Nothing, "__EVENTTARGET", RowLink(b, "Qx Test Co", "Edit"))
            Assert.Contains("editID=", b.Url)
            ' The edit page is the same form, prefilled with the stored city.
            Assert.Contains("value=""Springfield""", b.Html)
            ' Saving an edit uses the same button as creating.
            b.Post("btnCreateAccount", "CompanyName", "Qx Renamed Co", "cityField", "Shelbyville")
            Assert.Equal("Shelbyville", Value("SELECT City FROM " & table & " WHERE DisplayName = 'Qx Renamed Co'"))
            b.Get("BVAdmin/" & page & ".aspx?StartCharacter=Q&EndCharacter=Q")
            ' The delete link posts back to the list. The returned page must no longer show the
            ' renamed contact.
            Assert.DoesNotContain("Qx Renamed Co", b.Post(Nothing, "__EVENTTARGET", RowLink(b, "Qx Renamed Co", "Delete")))
            ' Zero matching rows confirms the delete reached the database.
            Assert.Equal("0", Value("SELECT CAST(COUNT(*) AS CHAR) FROM " & table & " WHERE DisplayName LIKE 'Qx %'"))
        Finally
            ' Everything named "Qx ..." is removed even when an assertion fails midway, so a rerun
            ' starts clean.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM " & table & " WHERE DisplayName LIKE 'Qx %'")
        End Try
    End Sub

    <Fact>
    Public Sub VendorIsCreatedListedByLetterEditedAndDeleted()
        ContactIsCreatedListedByLetterEditedAndDeleted("people_Vendors", "bvc_Vendor", "vendors")
    End Sub

    <Fact>
    Public Sub ManufacturerIsCreatedListedByLetterEditedAndDeleted()
        ContactIsCreatedListedByLetterEditedAndDeleted("people_Manufacturers", "bvc_Manufacturer", "manufacturers")
    End Sub

    <Fact>
    Public Sub MailingListIsCreatedGivenAndRelievedOfMembersRenamedAndDeleted()
        ' The private flag is joined after the name, so one scalar checks both. For example, "Qm
        ' Test List 1" means a private list.
        Const List As String = "SELECT CONCAT(Name, ' ', Private) FROM bvc_MailingList WHERE Name LIKE 'Qm %'"
        Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
        Try
            b.Get("BVAdmin/people_MailingLists.aspx")
            ' The name is posted with spaces on both ends. The following asserts expect the
            ' trimmed name, so the page trims before saving.
            b.Post("ImageButton1", "NewGroupName", " Qm Test List ", "chkPrivate", "on")
            ' The star in the column after the name is how the grid marks a private list.
            Assert.Matches("Qm Test List</td><td>\*</td>", b.Html)
            Assert.Equal("Qm Test List 1", Value(List))
            b.Post(Nothing, "__EVENTTARGET", RowLink(b, "Qm Test List", "Edit"))
            Assert.Contains("value=""Qm Test List""", b.Html)
            ' The keyword search finds users by part of their address. The first RowSelector
            ' checkbox is then ticked so that user is added.
            b.Post("btnFind", "KeywordField", "admin@store")
            b.Post("AddButton", b.FieldName("RowSelector"), "on")
            ' Members are listed as options of a list box whose text is the address.
            Assert.Contains(">admin@store.example</option>", b.Html)
            Assert.Equal("admin@store.example", Value("SELECT m.EmailAddress FROM bvc_MailingListMember m JOIN bvc_MailingList l ON l.ID = m.ListID WHERE l.Name = 'Qm Test List'"))
            ' Removing posts the selected option's value from the member list.
            b.Post("RemoveButton", "MemberList", "admin@store.example")
            Assert.DoesNotContain(">admin@store.example</option>", b.Html)
            ' With chkPrivate given Nothing, the saved list is expected to be public, and the
            ' database shows 0 afterwards.
            b.Post("SaveInfoButton", "NameField", "Qm Renamed List", "chkPrivate", Nothing)
            Assert.EndsWith("people_MailingLists.aspx", b.Url)
            Assert.Equal("Qm Renamed List 0", Value(List))
            Assert.DoesNotContain("Qm Renamed List", b.Post(Nothing, "__EVENTTARGET", RowLink(b, "Qm Renamed List", "Delete")))
            ' After the delete no row matches, and Value yields Nothing rather than an empty
            ' string.
            Assert.Null(Value(List))
        Finally
            ' Members are deleted before their lists. The join only finds them while the list rows
            ' still exist.
            TestSite.Execute(TestSite.StoreConnection, "DELETE m FROM bvc_MailingListMember m JOIN bvc_MailingList l ON l.ID = m.ListID WHERE l.Name LIKE 'Qm %'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_MailingList WHERE Name LIKE 'Qm %'")
        End Try
    End Sub

    <Fact>
    Public Sub PricingLevelSavedOnThePageGivesItsUsersTheLevelPriceInTheStore()
        ' The core services use this connection string, so the product and user made here land in
        ' the store database the running site reads.
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        ' The current levels are kept so that the Finally block can write them back unchanged.
        Dim levels() As Discounting.PricingLevel = PricingLevels.GetAll()
        ' Any leftover product or user from an earlier failed run is deleted first, so the creates
        ' do not collide.
        CatalogServices.Products.Delete("QP-1")
        CatalogServices.Products.CreateNewProduct(New Catalog.Product With {.ID = "QP-1", .ProductName = "Qp Level Kite", .SitePrice = 20D, .ListPrice = 25D,
            .Status = Catalog.ProductStatus.Active, .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = 50})
        MembershipServices.DeleteUser("qlevel@store.example")
        Dim u As Membership.UserAccount = MembershipServices.CreateUser("qlevel@store.example", "levelpass")
        ' The user is put on level 3, the level the page post below changes.
        u.PricingLevel = 3
        MembershipServices.UpdateUser(u)
        Try
            Dim b As Browser = AdminTests.SignIn("admin@store.example", "password")
            b.Get("BVAdmin/people_pricingLevels.aspx")
            ' Redirects are left unfollowed, so b.Url holds the page the save redirects to rather
            ' than what that page later loads.
            b.FollowRedirects = False
            b.Post("btnSave", "AmountField3", "10", "lstPricingType3", "1")
            Assert.EndsWith("people_Users.aspx", b.Url)
            ' Type 1 with amount 10 is stored as the level's row, with the amount at four decimal
            ' places.
            Assert.Equal("1 10.0000", Value("SELECT CONCAT(PricingType, ' ', Amount) FROM bvc_PricingLevel WHERE ID = 3"))
            Dim shopper As New Browser
            shopper.Get("login.aspx")
            shopper.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "qlevel@store.example", "LoginControl1$inPassword", "levelpass")
            Const SitePrice As String = "id=""lblSitePrice""[^>]*>[^<]*"
            ' The level user sees $18.00 for the $20 site price. An anonymous browser still sees
            ' $20.00, so the level price depends on the signed-in account.
            Assert.Contains("$18.00", Regex.Match(shopper.Get("productinfo.aspx?ProductID=QP-1"), SitePrice).Value)
            Assert.Contains("$20.00", Regex.Match(New Browser().Get("productinfo.aspx?ProductID=QP-1"), SitePrice).Value)
        Finally
            PricingLevels.Update(levels)
            MembershipServices.DeleteUser("qlevel@store.example")
            CatalogServices.Products.Delete("QP-1")
        End Try
    End Sub

    <Fact>
    Public Sub LetterRangesListAndCountNamesByTheirFirstCharacters()
        ' From here on the tests run against the test database, not the store the page tests use.
        TestSite.UseTestDatabase()
        TestSite.Execute(TestSite.TestConnection, "DELETE FROM bvc_Vendor")
        ' The names mix case, a leading digit and a leading punctuation mark to probe how letter
        ' ranges and buckets treat first characters.
        For Each name As String In New String() {"Zenith", "apex supply", "3M", "Bolt & Co", "Acme Tools", "AZZZZZZZZZ Last", "!Bang"}
            Assert.True(Vendors.CreateNew(New Contacts.Vendor With {.DisplayName = name}))
        Next
        Dim names = Function(dt As DataTable) String.Join(", ", (From r As DataRow In dt.Rows Select CStr(r("DisplayName"))).ToArray)
        ' The range is case-insensitive and covers every name starting with the end letter. "apex
        ' supply" and "AZZZZZZZZZ Last" both fall in A to A.
        Assert.Equal("Acme Tools, apex supply, AZZZZZZZZZ Last", names(Vendors.ListVendorsAlphabetical("A", "A")))
        Assert.Equal("3M", names(Vendors.ListVendorsAlphabetical("0", "9")))
        Assert.Equal("Acme Tools, apex supply, AZZZZZZZZZ Last, Bolt & Co, Zenith", names(Vendors.ListVendorsAlphabetical("A", "ZZZZZZZZ")))
        ' An empty start letter lifts the lower bound, so even "!Bang" and "3M" are returned.
        Assert.Equal(7, Vendors.ListVendorsAlphabetical("", "ZZZZZZZZ").Rows.Count)
        Dim counts() As Integer = Vendors.ListVendorsAlphabeticalCount()
        Assert.Equal(27, counts.Length)
        ' With these seven names, the asserted counts fit indices 0 to 25 as A to Z. The last
        ' index holds the one name starting with a digit, and "!Bang" is counted in none of the
        ' five shown.
        Assert.Equal("3 1 0 1 1", String.Join(" ", counts(0), counts(1), counts(2), counts(25), counts(26)))
    End Sub

    <Fact>
    Public Sub MailingListMembershipGoesByAddressOnEachListAndEndsWithTheList()
        TestSite.UseTestDatabase()
        Assert.True(MailingLists.CreateNewList("Ml News", 0))
        Assert.True(MailingLists.CreateNewList("Ml Staff", 1))
        ' The lists' IDs are read from the table because CreateNewList only reports success.
        Dim id = Function(name As String) CInt(TestSite.Scalar(TestSite.TestConnection, "SELECT CAST(ID AS CHAR) FROM bvc_MailingList WHERE Name = '" & name & "'"))
        Dim news As Integer = id("Ml News"), staff As Integer = id("Ml Staff")
        ' Adding the same address again, with different case and without spaces, still returns
        ' True. GetMembers then holds a single row.
        Assert.True(MailingLists.AddMember(news, " Admin@Store.example "))
        Assert.True(MailingLists.AddMember(news, "admin@store.example"))
        ' A list ID that does not exist is refused.
        Assert.False(MailingLists.AddMember(-1, "admin@store.example"))
        Assert.Equal(1, MailingLists.GetMembers(news).Rows.Count)
        ' Membership checks ignore case and surrounding spaces.
        Assert.True(MailingLists.CheckMemberShip(news, "ADMIN@store.example "))
        Assert.False(MailingLists.CheckMemberShip(staff, "admin@store.example"))
        ' GetNonMembers lists each known address not on the given list, so admin shows up for
        ' Staff only.
        Assert.Equal(0, MailingLists.GetNonMembers(news).Select("Email = 'admin@store.example'").Length)
        Assert.Equal(1, MailingLists.GetNonMembers(staff).Select("Email = 'admin@store.example'").Length)
        ' Staff was created with the private flag 1, so it is left out of the public lists.
        Assert.Equal(0, MailingLists.GetPublicLists.Select("Name = 'Ml Staff'").Length)
        Assert.True(MailingLists.RemoveMember(news, "admin@store.example"))
        Assert.False(MailingLists.CheckMemberShip(news, "admin@store.example"))
        MailingLists.AddMember(staff, "bob@store.example")
        ' Deleting a list also removes its member rows.
        Assert.True(MailingLists.DeleteList(staff))
        Assert.False(MailingLists.CheckMemberShip(staff, "bob@store.example"))
        Assert.Equal("0", TestSite.Scalar(TestSite.TestConnection, "SELECT CAST(COUNT(*) AS CHAR) FROM bvc_MailingListMember WHERE ListID = " & staff))
        MailingLists.DeleteList(news)
    End Sub

    <Fact>
    Public Sub PricingLevelLowersTheSitePriceByItsTypeButNeverRaisesIt()
        TestSite.UseTestDatabase()
        Dim levels() As Discounting.PricingLevel = PricingLevels.GetAll()
        ' Levels 1 to 6 each get one type and amount from these arrays. AdjustCost appears twice
        ' so that both a lowering and a raising result are tested.
        Dim types() As Discounting.SaleDiscountType = {Discounting.SaleDiscountType.Percent, Discounting.SaleDiscountType.Amount, Discounting.SaleDiscountType.AmountOff,
            Discounting.SaleDiscountType.AdjustPrice, Discounting.SaleDiscountType.AdjustCost, Discounting.SaleDiscountType.AdjustCost}
        Dim amounts() As Decimal = {10D, 10D, 5D, 50D, 2D, 15D}
        For i As Integer = 0 To 5
            levels(i).PricingType = types(i)
            levels(i).Amount = amounts(i)
        Next
        Assert.True(PricingLevels.Update(levels))
        Dim prices As New List(Of String)
        For Each level As Discounting.PricingLevel In PricingLevels.GetAll()
            ' Stopping after ID 6 relies on GetAll returning levels in ID order, matching the six
            ' array slots set above.
            If level.ID > 6 Then Exit For
            ' Each level gets a fresh product, so one level's result cannot feed the next.
            Dim p As New Catalog.Product With {.ListPrice = 30D, .SitePrice = 20D, .SiteCost = 10D}
            PricingLevels.ApplyPricingLevelToProduct(level, p)
            prices.Add(p.SitePrice.ToString("0.00"))
        Next
        ' 10% off the list price (27) and cost plus 15 (25) are above the site price, which stays.
        Assert.Equal("20.00 18.00 15.00 15.00 12.00 20.00", String.Join(" ", prices))
    End Sub

End Class
