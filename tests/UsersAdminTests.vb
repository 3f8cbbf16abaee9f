Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The users admin over HTTP against the running store: searching with the user picker, creating,
''' editing (groups, pricing level, password), the address book, deleting, and the people plug-in
''' page; then the membership rules these rest on, against the test database. Each test makes its
''' own users (user names ending in "@ua.example") and group "UaTesters" and removes them.
''' </summary>
Public Class UsersAdminTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own admin browser that is
    ''' already signed in.
    ''' </summary>
    Private ReadOnly _b As Browser

    ''' <summary>
    ''' Points the data layer at the running store before Cleanup, so users and groups left behind
    ''' by an earlier failed run are removed before the test starts.
    ''' </summary>
    Public Sub New()
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    ''' <summary>
    ''' Resets the connection first because the last two tests switch Db to store_test through
    ''' UseTestDatabase. Without the reset, this cleanup would miss the running store.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    Private Shared Sub Cleanup()
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_User WHERE UserName LIKE '%@ua.example'").Rows
            MembershipServices.DeleteUserByID(CInt(r("ID")))
        Next
        SecurityServices.Roles.DeleteRole("UaTesters")
    End Sub

    Private Shared Function NewUser(ByVal name As String, ByVal first As String, ByVal last As String) As Membership.UserAccount
        Return MembershipServices.CreateUser(name & "@ua.example", "secret1", name & "@ua.example", first, last)
    End Function

    ''' <summary>
    ''' The name of the check box that selects the user picker's row of that user.
    ''' </summary>
    Private Function RowBox(ByVal userName As String) As String
        ' Looks in the current page for the RowSelector input that is directly followed by a cell
        ' whose whole text is the user name. The escape makes "." and "@" match literally. If no
        ' row matches, the group value is an empty string.
        Return Regex.Match(_b.Html, "name=""([^""]*RowSelector)""[^>]*/></td><td>" & Regex.Escape(userName) & "<").Groups(1).Value
    End Function

    ''' <summary>
    ''' The keyword "uatest" matches ada's last name "Uatester" in a different case but not bob's
    ''' "Other". Ticking only ada's row and pressing edit must open her edit page by ID.
    ''' </summary>
    <Fact>
    Public Sub UsersPageSearchesAndOpensTheSelectedUser()
        Dim ada As Membership.UserAccount = NewUser("ada", "Ada", "Uatester")
        NewUser("bob", "Bob", "Other")
        _b.Get("BVAdmin/people_Users.aspx")
        _b.Post("btnFind", "lstSearchType", "LastName", "KeywordField", "uatest")
        Assert.Contains(">ada@ua.example<", _b.Html)
        Assert.DoesNotContain(">bob@ua.example<", _b.Html)
        _b.Post("btnEdit", RowBox("ada@ua.example"), "on")
        Assert.EndsWith("people_Users_Edit.aspx?id=" & ada.ID, _b.Url)
        Assert.Contains("value=""ada@ua.example""", _b.Html)
    End Sub

    <Fact>
    Public Sub UserPickerFindsByEmailAndFirstNameAndRerunsTheLastSearch()
        NewUser("cy", "Cyrano", "Bergerac")
        _b.Get("BVAdmin/people_Users.aspx")
        Assert.Contains(">cy@ua.example<", _b.Post("btnFind", "lstSearchType", "Email", "KeywordField", "cy@ua.ex"))
        Assert.DoesNotContain(">cy@ua.example<", _b.Post("btnFind", "lstSearchType", "FirstName", "KeywordField", "Roxane"))
        ' "yran" lies inside "Cyrano", so the first-name search matches within the field and not
        ' only at its start. The plain Get afterwards shows that the page brings back the last
        ' keyword and its results.
        Assert.Contains(">cy@ua.example<", _b.Post("btnFind", "lstSearchType", "FirstName", "KeywordField", "yran"))
        Dim html As String = _b.Get("BVAdmin/people_Users.aspx")
        Assert.Contains(">cy@ua.example<", html)
        Assert.Contains("value=""yran""", html)
    End Sub

    <Fact>
    Public Sub AddUserCreatesTheAccountAndOpensItForEdit()
        NewUser("taken", "T", "Aken")
        _b.Get("BVAdmin/people_Users.aspx")
        _b.Post("AddUserButton")
        ' A taken user name must produce an error and leave the form in place. The second save
        ' succeeds, and the assertions then read the new account back through MembershipServices.
        Assert.Contains("already exists", _b.Post("btnSave", "inUsername", "taken@ua.example", "inPassword", "secret1", "inFirstName", "Nia", "inLastName", "New"))
        _b.Post("btnSave", "inUsername", "nia@ua.example", "inPassword", "secret1", "inFirstName", "Nia", "inLastName", "New")
        Dim nia As Membership.UserAccount = MembershipServices.GetUser("nia@ua.example")
        Assert.EndsWith("people_Users_Edit.aspx?id=" & nia.ID, _b.Url)
        Assert.Equal("Nia New", nia.FirstName & " " & nia.LastName)
        Assert.True(MembershipServices.DoPasswordsMatch("secret1", nia))
    End Sub

    <Fact>
    Public Sub EditSavesNamePricingLevelAndTaxAndChangesGroups()
        Dim dee As Membership.UserAccount = NewUser("dee", "Dee", "Edit")
        SecurityServices.Roles.CreateRole("UaTesters")
        _b.Get("BVAdmin/people_Users_Edit.aspx?id=" & dee.ID)
        ' Each Add and Remove post changes the groups at once, which Roles confirms before
        ' anything is saved. Save then stores the name, pricing level 3 and tax exemption and
        ' returns to the list.
        Assert.Contains(">UaTesters</option>", _b.Post("AddButton", "NonMemberList", "UaTesters"))
        Assert.Equal(New String() {"UaTesters"}, SecurityServices.Roles.GetRolesForUser("dee@ua.example"))
        _b.Post("RemoveButton", "MemberList", "UaTesters")
        Assert.Empty(SecurityServices.Roles.GetRolesForUser("dee@ua.example"))
        _b.Post("SaveChangesButton", "inFirstName", "Deirdre", "lstPricingLevel", "3", "chkTaxExempt", "on")
        Assert.EndsWith("people_Users.aspx", _b.Url, StringComparison.OrdinalIgnoreCase)
        dee = MembershipServices.GetUserByID(dee.ID)
        ' Joins three fields into one string so a single assert covers them, expecting "Deirdre 3
        ' True".
        Assert.Equal("Deirdre 3 True", dee.FirstName & " " & dee.PricingLevel & " " & dee.TaxExempt)
        Assert.Contains("selected=""selected"" value=""3""", _b.Get("BVAdmin/people_Users_Edit.aspx?id=" & dee.ID))
    End Sub

    <Fact>
    Public Sub AddressesAreAddedEditedAndDeleted()
        Dim eve As Membership.UserAccount = NewUser("eve", "Eve", "Address")
        _b.Get("BVAdmin/people_Users_Edit.aspx?id=" & eve.ID)
        _b.Post("btnNewAddress")
        ' The user has only one address, so the edit and delete buttons act on it. Saving with
        ' only the city field changed must keep the other fields. The URL compare ignores case
        ' because the page's address uses "edit" in lower case.
        _b.Post("btnSave", "firstNameField", "Eve", "lastNameField", "Address", "address1Field", "12 Elm St", "cityField", "Springfield", "postalCodeField", "62701")
        Assert.Contains("people_Users_edit.aspx?id=" & eve.ID, _b.Url, StringComparison.OrdinalIgnoreCase)
        Assert.Contains("12 Elm St", _b.Html)
        _b.Post("btnEditAddress")
        Assert.Contains("value=""Springfield""", _b.Html)
        _b.Post("btnSave", "cityField", "Shelbyville")
        Assert.Contains("Shelbyville", _b.Html)
        Assert.Equal("Shelbyville", MembershipServices.GetUserByID(eve.ID).Addresses(0).City)
        Assert.DoesNotContain("12 Elm St", _b.Post("btnDeleteAddress"))
        Assert.Empty(MembershipServices.GetUserByID(eve.ID).Addresses)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedUsers()
        NewUser("fay", "Fay", "Gone")
        NewUser("gus", "Gus", "Gone")
        _b.Get("BVAdmin/people_Users.aspx")
        _b.Post("btnFind", "lstSearchType", "LastName", "KeywordField", "Gone")
        ' Both "Gone" users are listed, but only fay's box is ticked, so the confirmed delete must
        ' remove fay from the store and the list while gus stays.
        _b.Post("ConfirmedImageButton1", RowBox("fay@ua.example"), "on")
        Assert.Null(MembershipServices.GetUser("fay@ua.example"))
        Assert.DoesNotContain(">fay@ua.example<", _b.Html)
        Assert.Contains(">gus@ua.example<", _b.Html)
    End Sub

    <Fact>
    Public Sub PeoplePluginPageLoadsModulesFromItsOwnFolderOnly()
        ' Puts one control inside plugins/admin/people and one a level up. The page must render
        ' the first by plain name but neither "../" nor a full path may reach the second. Finally
        ' deletes both files and leaves the people folder in place.
        Dim admin As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin")
        Dim folder As String = IO.Path.Combine(admin, "people")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "UaPeople.ascx"), "<%@ Control %><p>People plug-in here</p>")
        IO.File.WriteAllText(IO.Path.Combine(admin, "UaOutside.ascx"), "<%@ Control %><p>Outside plug-in here</p>")
        Try
            Assert.Contains("People plug-in here", _b.Get("BVAdmin/PluginPeople.aspx?module=UaPeople.ascx"))
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginPeople.aspx?module=../UaOutside.ascx"))
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginPeople.aspx?module=" & Uri.EscapeDataString(IO.Path.Combine(admin, "UaOutside.ascx"))))
        Finally
            IO.File.Delete(IO.Path.Combine(folder, "UaPeople.ascx"))
            IO.File.Delete(IO.Path.Combine(admin, "UaOutside.ascx"))
        End Try
    End Sub

    <Fact>
    Public Sub UserSearchMatchesPartOfTheChosenFieldUpToTheLimit()
        ' Calls the core directly against store_test. "SMITH" and "smith" match both "Smithers"
        ' and "Smith" in any case. A limit of 0 returned both users, and a limit of 1 returned
        ' only hal. "y.mail" is part of ivy's email but not of her user name.
        TestSite.UseTestDatabase()
        Try
            MembershipServices.CreateUser("hal@ua.example", "secret1", "hal@ua.example", "Hal", "Smithers")
            MembershipServices.CreateUser("ivy@ua.example", "secret1", "ivy.mail@ua.example", "Ivy", "Smith")
            ' Turns the UserName column of the first table into one space-separated string, in the
            ' order the search returns the rows.
            Dim names = Function(ds As DataSet) String.Join(" ", ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("UserName"))))
            Assert.Equal("hal@ua.example ivy@ua.example", names(MembershipServices.SearchForUsersByLastName("SMITH", 0)))
            Assert.Equal("hal@ua.example", names(MembershipServices.SearchForUsersByLastName("smith", 1)))
            Assert.Equal("ivy@ua.example", names(MembershipServices.SearchForUsersByEmail("y.mail", 200)))
            Assert.Equal("", names(MembershipServices.SearchForUsersByUsername("y.mail", 200)))
            Assert.Equal("ivy@ua.example", names(MembershipServices.SearchForUsersByFirstName("iv", 200)))
        Finally
            Cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub UpdateKeepsTheAddressBookInOrderRefusesATakenNameAndDeleteTakesTheAddressesAndGroups()
        TestSite.UseTestDatabase()
        Try
            Dim jo As Membership.UserAccount = MembershipServices.CreateUser("jo@ua.example", "secret1")
            MembershipServices.CreateUser("kim@ua.example", "secret1")
            For Each city As String In New String() {"Alpha", "Beta", "Gamma"}
                Dim a As New Contacts.Address
                a.City = city
                jo.Addresses.Add(a)
            Next
            ' Trace: Alpha, Beta and Gamma are saved, and a pricing-only update must keep them.
            ' Setting the third to Delta and removing the first leaves "Beta Delta" in that order.
            ' Renaming jo to kim's name must throw DuplicateUserName.
            MembershipServices.UpdateUser(jo)
            jo = MembershipServices.GetUserByID(jo.ID)
            jo.PricingLevel = 2
            MembershipServices.UpdateUser(jo)
            jo = MembershipServices.GetUserByID(jo.ID)
            Assert.Equal(2, jo.PricingLevel)
            jo.Addresses(2).City = "Delta"
            jo.Addresses.RemoveAt(0)
            MembershipServices.UpdateUser(jo)
            Assert.Equal("Beta Delta", String.Join(" ", MembershipServices.GetUserByID(jo.ID).Addresses.Select(Function(a) a.City)))

            jo.UserName = "kim@ua.example"
            Dim ex = Assert.Throws(Of Membership.BVMembershipUserException)(Function() MembershipServices.UpdateUser(jo))
            Assert.Equal(Membership.CreateUserStatus.DuplicateUserName, ex.Status)

            SecurityServices.Roles.CreateRole("UaTesters")
            SecurityServices.Roles.AddUserToRole("jo@ua.example", "UaTesters")
            Assert.True(MembershipServices.DeleteUserByID(jo.ID))
            Assert.Empty(SecurityServices.Roles.GetUsersInRole("UaTesters"))
            ' Counts address rows with SQL because the deleted user can no longer be loaded. The
            ' group is checked empty just above.
            Assert.Equal("0", Db.Scalar("SELECT COUNT(*) FROM bvc_UserAddress WHERE UserID = @p0", jo.ID).ToString)
        Finally
            Cleanup()
        End Try
    End Sub

End Class
