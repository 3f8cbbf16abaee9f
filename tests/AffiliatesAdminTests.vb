Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ContactServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The affiliates admin over HTTP against the running store (list, create, edit, delete, the
''' affiliate program settings and the affiliate report), then the rules the report rests on
''' against the test database. Affiliates made here are named "Afa ..." and their orders numbered
''' "AFA-..."; both are removed when a test ends.
''' </summary>
Public Class AffiliatesAdminTests
    Implements IDisposable

    ''' <summary>
    ''' The signed-in browser, kept so that RowButton can read its current page.
    ''' </summary>
    Private _b As Browser

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so the cleanup runs
    ''' both before and after every test.
    ''' </summary>
    Public Sub New()
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test may switch Db to the test database, so the connection is set back before cleaning
        ' the store.
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
    End Sub

    Private Shared Sub Cleanup()
        OrdersAdminTests.DeleteOrders("AFA-")
        ' "New Affiliate" is the name btnAddNew gives, so an unrenamed one left by a failed run
        ' goes too.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Affiliate WHERE DisplayName LIKE 'Afa %' OR DisplayName = 'New Affiliate'").Rows
            Affiliates.Delete(CInt(r("ID")))
        Next
    End Sub

    Private Function SignIn() As Browser
        _b = AdminTests.SignIn("admin@store.example", "password")
        Return _b
    End Function

    ''' <summary>
    ''' CreateNew fills in the ID that callers use for links, orders and referrals.
    ''' </summary>
    Private Shared Function NewAffiliate(ByVal name As String, ByVal percent As Decimal) As Contacts.Affiliate
        Dim a As New Contacts.Affiliate With {.DisplayName = name, .CommissionAmount = percent, .ReferralDays = 30}
        Affiliates.CreateNew(a)
        Return a
    End Function

    ''' <summary>
    ''' The name of the grid's image button (Edit or Delete) in the row that shows the text.
    ''' </summary>
    Private Function RowButton(ByVal rowText As String, ByVal button As String) As String
        ' From the row text, scans lazily without crossing a "</tr>" to the first name attribute
        ' ending in the button ID. Singleline lets the scan span lines; with no match, the result
        ' is "".
        Return Regex.Match(_b.Html, Regex.Escape(rowText) & "(?:(?!</tr>).)*?name=""([^""]*" & button & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub AffiliatesAreListedCreatedEditedAndDeleted()
        SignIn().Get("BVAdmin/people_affiliates.aspx")
        _b.Post("btnAddNew")
        ' Adding a new affiliate opens its edit page, with the new ID in the URL.
        Dim id As Integer = CInt(Regex.Match(_b.Url, "id=(\d+)").Groups(1).Value)
        Assert.Contains("value=""New Affiliate""", _b.Html)
        Assert.Contains("default.aspx?affid=" & id, _b.Html)
        ' Takes the value of the second option in the state list, the first one the pattern skips.
        Dim region As String = Regex.Match(_b.Html, "name=""[^""]*lstState"".*?<option[^>]*value=""(\d+)"".*?<option[^>]*value=""(\d+)""", RegexOptions.Singleline).Groups(2).Value
        _b.Post("btnSave", "DisplayNameField", "Afa Kite Club", "CommissionAmountField", "7.5", "lstCommissionType", "1", "ReferralDaysField", "14", "TaxIDField", " 12-345 ", _
                "firstNameField", "Ada", "lastNameField", "Lovelace", "address1Field", "12 Elm St", "cityField", "Springfield", "lstState", region, "postalCodeField", "62701")
        Assert.EndsWith("people_affiliates.aspx", _b.Url)
        Assert.Contains("Afa Kite Club", _b.Html)
        Dim a As Contacts.Affiliate = Affiliates.GetAffiliate(id)
        ' TaxID comes back trimmed, and commission type 1 reads as AmountPerOrder. The invariant
        ' "0.0###" format prints 7.5 as "7.5" under any culture.
        Assert.Equal("7.5 AmountPerOrder 14 12-345 Springfield " & region, a.CommissionAmount.ToString("0.0###", Globalization.CultureInfo.InvariantCulture) & " " & a.CommissionType.ToString & " " & a.ReferralDays & " " & a.TaxID & " " & a.Address.City & " " & a.Address.StateCode)

        ' The row's image button name is posted as the clicked button, which Post sends as its
        ' .x/.y pair.
        _b.Post(RowButton("Afa Kite Club", "EditButton"))
        Assert.Contains("people_affiliates_edit.aspx?ID=" & id, _b.Url)
        Assert.Contains("value=""Afa Kite Club""", _b.Html)
        _b.Get("BVAdmin/people_affiliates.aspx")
        _b.Post(RowButton("Afa Kite Club", "DeleteButton"))
        Assert.DoesNotContain("Afa Kite Club", _b.Html)
        Assert.Null(Affiliates.GetAffiliate(id))
    End Sub

    <Fact>
    Public Sub AffiliateProgramSettingsAreSaved()
        ' Rows of policy types 5 and 6 are copied so that Finally can write them back exactly.
        Dim policies As DataTable = Db.GetTable("SELECT ID, PolicyType, Name, Description, SortOrder FROM bvc_Policy WHERE PolicyType IN (5, 6)")
        ' The unchanged settings page is kept, so that reposting it in Finally saves the original
        ' values again.
        Dim html As String = SignIn().Get("BVAdmin/affiliate.aspx"), url As String = _b.Url
        Try
            Assert.Contains("Changes Saved", _b.Post("btnSave", "AffiliateCommission", "12.5", "AffiliateCommissionTypeField", "1", "AffiliateReferralDaysField", "45", _
                "AffiliateQueryStringNameField", "ref", "chkAffiliateSignupAllowed", "on", "AffiliateTermsField", "Afa terms"))
            ' Reads the five settings in order; the type goes in as 1 and the ticked box as "1".
            Assert.Equal("12.5 1 45 ref 1", String.Join(" ", (From n In {"AffiliateCommission", "AffiliateCommissionType", "AffiliateReferralDays", "AffiliateQueryStringName", "AffiliateSignupAllowed"}
                                                              Select TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = '" & n & "'"))))
            Assert.Contains("Afa terms</textarea>", _b.Get("BVAdmin/affiliate.aspx"))
            ' Once the query string name is "ref", a new affiliate's link uses it.
            Assert.Contains("default.aspx?ref=", _b.Get("BVAdmin/people_affiliates_edit.aspx?id=" & NewAffiliate("Afa Link", 5D).ID))
        Finally
            _b.Html = html : _b.Url = url
            _b.Post("btnSave")
            Db.Execute("DELETE FROM bvc_Policy WHERE PolicyType IN (5, 6)")
            For Each r As DataRow In policies.Rows
                Db.Execute("INSERT INTO bvc_Policy (ID, PolicyType, Name, Description, SortOrder) VALUES (@p0, @p1, @p2, @p3, @p4)", r(0), r(1), r(2), r(3), r(4))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ReportShowsTheAffiliatesReferralsAndOrdersOfTheMonth()
        Dim a As Contacts.Affiliate = NewAffiliate("Afa Report", 10D)
        Dim shopper As New Browser
        ' A shopper's visit with affid is the one referral the report must count.
        shopper.Get("default.aspx?affid=" & a.ID)
        Dim orderID As Integer = OrdersAdminTests.NewOrder("AFA-1", DateTime.Now)
        ' Links the order to the affiliate directly in the database.
        Db.Execute("UPDATE bvc_Order SET AffiliateID = @p0 WHERE ID = @p1", a.ID, orderID)
        SignIn().Get("BVAdmin/reports.affiliates.aspx")
        Dim html As String = _b.Post("btnShow", "lstAffiliates", a.ID.ToString)
        Dim row As String = Regex.Match(html, "Afa Report</span>.*?</div>", RegexOptions.Singleline).Value
        ' Expects one referral, one order, a 100 percent rate and a 2.50 commission. "[.,]" and
        ' the optional space allow other decimal and percent styles.
        Assert.Matches(">1</span>.*>1</span>.*>100[.,]00 ?%</span>.*2[.,]50</span>", row)
        Assert.Contains(">AFA-1</a>", row)
    End Sub

    <Fact>
    Public Sub ReferralsCountFromTheFirstToTheEndOfTheLastDayAndGoWithTheirAffiliate()
        TestSite.UseTestDatabase()
        Dim a As Contacts.Affiliate = NewAffiliate("Afa Rules", 5D)
        Dim other As Contacts.Affiliate = NewAffiliate("Afa Other", 5D)
        Dim first As New DateTime(2024, 3, 1)
        ' Referrals one second before 1 March, at midnight on 1 March, at 23:59:59 on 31 March,
        ' and at midnight on 1 April.
        For Each t As DateTime In {first.AddSeconds(-1), first, first.AddDays(31).AddSeconds(-1), first.AddDays(31)}
            Db.Execute("INSERT INTO bvc_AffiliateReferral (AffiliateID, TimeOfReferral, ReferrerURL) VALUES (@p0, @p1, '')", a.ID, t)
        Next
        Db.Execute("INSERT INTO bvc_AffiliateReferral (AffiliateID, TimeOfReferral, ReferrerURL) VALUES (@p0, @p1, '')", other.ID, first)
        ' The end argument is midnight on 31 March, yet the 23:59:59 referral is found and April's
        ' is not, so the end day counts whole.
        Dim found As DataTable = Affiliates.GetReferrals(a.ID, first, first.AddMonths(1).AddDays(-1))
        ' The other affiliate's referral at the same instant is left out.
        Assert.Equal({first, first.AddDays(31).AddSeconds(-1)}, From r As DataRow In found.Rows Select CDate(r("TimeOfReferral")))
        Assert.NotNull(found.DataSet)

        Assert.True(Affiliates.Delete(a.ID))
        ' A second delete, and an update of the deleted affiliate, both report False.
        Assert.False(Affiliates.Delete(a.ID))
        Assert.Null(Affiliates.GetAffiliate(a.ID))
        Assert.False(Affiliates.Update(a))
        Assert.Equal(0, Affiliates.GetReferrals(a.ID, Date.MinValue, first.AddYears(1)).Rows.Count)
        ' A range of one day includes a referral at its very midnight.
        Assert.Equal(1, Affiliates.GetReferrals(other.ID, first, first).Rows.Count)
        Assert.Equal({"Afa Other"}, From r As DataRow In Affiliates.ToDataTable.Rows Where CStr(r("DisplayName")).StartsWith("Afa ") Select CStr(r("DisplayName")))
    End Sub

End Class
