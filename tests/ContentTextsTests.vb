Imports System.Linq
Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.ContentServices

''' <summary>
''' The content admin's texts over HTTP: custom pages, meta tags, the privacy policy, shipping,
''' return and terms texts, help and site terms, each seen where the store shows it; then the
''' ordering rules of policy sections against the test database. Pages changed are posted back as
''' first shown when the test ends, and what a test adds it deletes.
''' </summary>
Public Class ContentTextsTests
    Implements IDisposable

    Private ReadOnly _b As Browser
    ''' <summary>
    ''' Undo actions run by Dispose; Open inserts each at the front, so pages are restored in the
    ''' reverse of the order they were opened.
    ''' </summary>
    Private ReadOnly _undo As New List(Of Action)

    Public Sub New()
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Redirects are followed during the undo posts whatever a test set.
        _b.FollowRedirects = True
        For Each undo As Action In _undo
            undo()
        Next
    End Sub

    ''' <summary>
    ''' Opens the page; when the test ends it is posted back as shown now with the button.
    ''' </summary>
    Private Sub Open(ByVal page As String, ByVal undoButton As String)
        ' The HTML and URL are captured before any edit, so the form still holds the values the
        ' page first showed.
        Dim html As String = _b.Get(page), url As String = _b.Url
        _undo.Insert(0, Sub()
                            ' Putting the captured page back into the browser makes Post build its
                            ' request from the form as first shown.
                            _b.Html = html : _b.Url = url
                            _b.Post(undoButton)
                        End Sub)
    End Sub

    Private Shared Function Query(ByVal sql As String) As String
        ' Returns the first value of the query; the site term test relies on it being Nothing when
        ' no row matches.
        Return TestSite.Scalar(TestSite.StoreConnection, sql)
    End Function

    ''' <summary>
    ''' The name of the button with the ID in the grid row that shows rowText.
    ''' </summary>
    Private Function RowButton(ByVal rowText As String, ByVal button As String) As String
        ' From the escaped row text, the tempered token (?:(?!</tr>).)*? scans lazily without
        ' crossing a </tr> to the first name attribute ending in button, and Singleline lets it
        ' run over line breaks. Group 1 is the full control name, or an empty string when nothing
        ' matches; button is not escaped and acts as a regex fragment.
        Return Regex.Match(_b.Html, Regex.Escape(rowText) & "(?:(?!</tr>).)*?name=""([^""]*" & button & ")""", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub CustomPageIsCreatedEditedShownInTheFooterMenuAndDeleted()
        _b.Get("BVAdmin/content_custompages.aspx")
        _b.Post("btnAddNewPage")
        ' Adding a page redirects to its edit page, and the new ID is read from that URL.
        Dim id As String = Regex.Match(_b.Url, "content_custompages_edit\.aspx\?id=(\d+)").Groups(1).Value
        ' An uploaded image is expected to be stored under images as CustomMenu plus the page ID,
        ' whatever name it was uploaded with.
        Dim image As String = IO.Path.Combine(TestSite.SrcPath, "images", "CustomMenu" & id & ".svg")
        Try
            Assert.Contains("value=""New Custom Page""", _b.Html)
            _b.PostFile("btnUpload", "inImageURL", "button.svg", "<svg xmlns=""http://www.w3.org/2000/svg""/>")
            Assert.Contains("data=""../images/CustomMenu" & id & ".svg""", _b.Html)
            Assert.True(IO.File.Exists(image))
            _b.Post("btnSave", "inName", "Cp Garden Notes", "inMenuName", "Cp Notes", "DescriptionField", "<p>Cp water in the morning.</p>")
            ' A successful save redirects back to the page list.
            Assert.EndsWith("content_custompages.aspx", _b.Url)
            Dim page As String = _b.Get("custom.aspx?id=" & id)
            Assert.Contains(">Cp Garden Notes</span></h1>", page)
            Assert.Contains("<p>Cp water in the morning.</p>", page)
            ' The footer link uses the menu name, not the page name.
            Assert.Matches("custom\.aspx\?id=" & id & """>Cp Notes</a>", _b.Get("default.aspx"))

            _b.Get("BVAdmin/content_custompages_edit.aspx?id=" & id)
            ' Passing Nothing for the checkbox submits the form with the box unticked, which takes
            ' the page out of the footer menu.
            _b.Post("btnSave", "chkShowInBottomMenu", Nothing)
            Assert.DoesNotContain(">Cp Notes</a>", _b.Get("default.aspx"))
            _b.Get("BVAdmin/content_custompages.aspx")
            _b.Post(RowButton("Cp Garden Notes", "DeleteButton"))
            Assert.DoesNotContain("Cp Garden Notes", _b.Html)
            ' Deleting the row removes both the database record and the uploaded image.
            Assert.Equal("0", Query("SELECT CAST(COUNT(*) AS CHAR) FROM bvc_CustomPage WHERE ID = " & id))
            Assert.False(IO.File.Exists(image))
        Finally
            ' The finally block deletes by ID as well, which does nothing when the row is already
            ' gone.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_CustomPage WHERE ID = @p0", id)
            IO.File.Delete(image)
        End Try
    End Sub

    <Fact>
    Public Sub MetaTagsAreSavedAndShownOnStorePages()
        ' Registering the page with Open makes Dispose post the original keywords and description
        ' back.
        Open("BVAdmin/content_metatags.aspx", "btnSave")
        Assert.Contains("Changes Saved", _b.Post("btnSave", "inKeywords", "mt kites, mt string", "inDescription", "Mt kites for windy days."))
        Dim home As String = _b.Get("default.aspx")
        Assert.Contains("<meta name=""keywords"" content=""mt kites, mt string"" />", home)
        Assert.Contains("<meta name=""description"" content=""Mt kites for windy days."" />", home)
    End Sub

    <Fact>
    Public Sub PrivacySectionIsAddedEditedMovedUpAndShownOnThePrivacyPage()
        ' Moving a section rewrites other rows' sort orders, so all type 1 sort orders are kept
        ' and written back in the finally block.
        Dim orders As DataTable = TorriTra.IXNOTRO.DataLayer.Db.GetTable("SELECT ID, SortOrder FROM bvc_Policy WHERE PolicyType = 1")
        ' The section now shown last, using the same SortOrder then ID ordering; a new section
        ' must appear after it.
        Dim last As String = Query("SELECT Name FROM bvc_Policy WHERE PolicyType = 1 ORDER BY SortOrder DESC, ID DESC LIMIT 1")
        _b.Get("BVAdmin/content_privacy.aspx")
        _b.Post("btnAddNewPolicy")
        Dim id As String = Regex.Match(_b.Url, "content_privacy_edit\.aspx\?id=(\d+)").Groups(1).Value
        Try
            Assert.Contains("value=""New Heading""", _b.Html)
            _b.Post("btnSave", "inName", "Pp Cookies", "DescriptionField", "<p>Pp we keep a cart cookie.</p>")
            Assert.EndsWith("content_privacy.aspx", _b.Url)
            Assert.Matches(New Regex(Regex.Escape(last) & ".*Pp Cookies", RegexOptions.Singleline), _b.Html)
            ' One Up press on the new, last section places it before the previous last one.
            _b.Post(RowButton("Pp Cookies", "UpButton"))
            Assert.Matches(New Regex("Pp Cookies.*" & Regex.Escape(last), RegexOptions.Singleline), _b.Html)
            ' The privacy page shows each section as an h2 heading followed by its description, in
            ' the same order as the admin list.
            Assert.Matches(New Regex("<h2>Pp Cookies</h2><p>Pp we keep a cart cookie.</p>.*<h2>" & Regex.Escape(last) & "</h2>", RegexOptions.Singleline), _b.Get("Privacy.aspx"))
            _b.Get("BVAdmin/content_privacy.aspx")
            _b.Post(RowButton("Pp Cookies", "DeleteButton"))
            Assert.DoesNotContain("Pp Cookies", _b.Html)
        Finally
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Policy WHERE ID = @p0", id)
            For Each r As DataRow In orders.Rows
                TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_Policy SET SortOrder = @p0 WHERE ID = @p1", r("SortOrder"), r("ID"))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ShippingReturnAndTermsTextsAreShownInTheStore()
        Open("BVAdmin/content_shipping.aspx", "btnSave")
        ' The text is posted with spaces around it; the popup only has to contain the inner HTML.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "ShippingPolicyField", " <p>Sr ships within a day.</p> "))
        Assert.Contains("<p>Sr ships within a day.</p>", _b.Get("PolicyPopup.aspx?Policy=Shipping"))

        Open("BVAdmin/returns.aspx", "btnSave")
        Assert.Contains("Changes Saved", _b.Post("btnSave", "ReturnFormIntroField", "<p>Sr fill this in.</p>", "ReturnFormPolicyField", "<p>Sr thirty days.</p>"))
        Dim form As String = _b.Get("ReturnForm.aspx")
        Assert.Contains("<p>Sr fill this in.</p>", form)
        Assert.Contains("<p>Sr thirty days.</p>", form)

        Open("BVAdmin/terms.aspx", "btnSave")
        ' Ticking chkRequireAgree must store "1" in RequireTermsAgreement, and the undo post of
        ' the original form restores it.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "inName", "Sr Terms of Sale", "DescriptionField", "<p>Sr pay before we ship.</p>", "chkRequireAgree", "on"))
        Assert.Equal("1", Query("SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'RequireTermsAgreement'"))
        Assert.Contains("<h2>Sr Terms of Sale</h2><p>Sr pay before we ship.</p>", _b.Get("terms1.aspx"))
    End Sub

    <Fact>
    Public Sub HelpQuestionIsAddedEditedAndDeleted()
        _b.Get("BVAdmin/content_help.aspx")
        _b.Post("btnAddNewPolicy")
        Dim id As String = Regex.Match(_b.Url, "content_help_edit\.aspx\?id=(\d+)").Groups(1).Value
        Try
            _b.Post("btnSave", "inName", "Hq How do I track my order?", "AnswerEditor", "Hq Use the tracking page.")
            Assert.EndsWith("content_help.aspx", _b.Url)
            Assert.Contains("Hq How do I track my order?", _b.Html)
            ' CONCAT_WS checks the kind and the answer in one value: the numeric value of HelpDoc,
            ' a space, then the answer text.
            Assert.Equal(CInt(PolicyTypes.HelpDoc) & " Hq Use the tracking page.", Query("SELECT CONCAT_WS(' ', PolicyType, Description) FROM bvc_Policy WHERE ID = " & id))
            _b.Post(RowButton("Hq How do I track", "DeleteButton"))
            Assert.DoesNotContain("Hq How do I track", _b.Html)
        Finally
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Policy WHERE ID = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub SiteTermIsEditedAndShownThenATermIsAddedOnceAndDeleted()
        ' Kept so the finally block can write the original title back.
        Dim original As String = Query("SELECT SiteTermValue FROM bvc_SiteTerm WHERE SiteTerm = 'PrivacyPolicy'")
        Try
            _b.Get("BVAdmin/SiteTerms.aspx")
            ' Pressing Edit turns the row into an editor, and the same row's Update button is then
            ' found and posted.
            _b.Post(RowButton(">PrivacyPolicy<", "EditButton"))
            _b.Post(RowButton(">PrivacyPolicy<", "UpdateButton"), "EditTermValueField", " St Our Privacy Promise ")
            ' The value was posted with spaces around it and is shown trimmed, in the list and as
            ' the privacy page title.
            Assert.Contains(">St Our Privacy Promise<", _b.Html)
            Assert.Contains("<h1><span id=""TitleLabel"">St Our Privacy Promise</span></h1>", _b.Get("Privacy.aspx"))

            _b.Get("BVAdmin/SiteTerms.aspx")
            ' The term name is posted padded with spaces; the next query finds it under the
            ' trimmed name.
            _b.Post("btnNew", "NewTermField", " StSampleTerm ", "NewTermValueField", "St sample")
            Assert.Equal("St sample", Query("SELECT SiteTermValue FROM bvc_SiteTerm WHERE SiteTerm = 'StSampleTerm'"))
            ' A second add with the same name is refused with a message instead of making a
            ' duplicate.
            Assert.Contains("That term already exists", _b.Post("btnNew", "NewTermField", "StSampleTerm", "NewTermValueField", "St other"))
            _b.Post(RowButton(">StSampleTerm<", "DeleteButton"))
            ' After the delete no row is left, so Query gives Nothing.
            Assert.Null(Query("SELECT SiteTermValue FROM bvc_SiteTerm WHERE SiteTerm = 'StSampleTerm'"))
        Finally
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_SiteTerm SET SiteTermValue = @p0 WHERE SiteTerm = 'PrivacyPolicy'", original)
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_SiteTerm WHERE SiteTerm = 'StSampleTerm'")
        End Try
    End Sub

    <Fact>
    Public Sub PolicySectionsMoveWithinTheirKindButNotPastEitherEnd()
        TestSite.UseTestDatabase()
        ' B and C share a sort order; the ID breaks the tie.
        Dim a As String = CStr(Policies.CreateNew("A", "", PolicyTypes.HelpDoc, 1))
        Dim b As String = CStr(Policies.CreateNew("B", "", PolicyTypes.HelpDoc, 2))
        Dim c As String = CStr(Policies.CreateNew("C", "", PolicyTypes.HelpDoc, 2))
        Dim other As String = CStr(Policies.CreateNew("X", "", PolicyTypes.Shipping, 9))
        ' Lists the HelpDoc sections in the order GetByType returns them, each as its name
        ' followed by its sort order, e.g. "A1,B2,C2".
        Dim order As Func(Of String) = Function() String.Join(",", Policies.GetByType(PolicyTypes.HelpDoc).Rows.Cast(Of DataRow).Select(Function(r) r("Name") & r("SortOrder")))
        Try
            ' A cannot move up from first place, C cannot move down because the higher ID places
            ' it last, and a Shipping row cannot move within HelpDoc.
            Assert.False(Policies.MoveUp(a, PolicyTypes.HelpDoc))
            Assert.False(Policies.MoveDown(c, PolicyTypes.HelpDoc))
            Assert.False(Policies.MoveUp(other, PolicyTypes.HelpDoc))
            Assert.Equal("A1,B2,C2", order())
            ' C moves above B: C keeps 2 and B takes 3, giving "A1,C2,B3".
            Assert.True(Policies.MoveUp(c, PolicyTypes.HelpDoc))
            Assert.Equal("A1,C2,B3", order())
            ' A and C then trade values 1 and 2, giving "C1,A2,B3".
            Assert.True(Policies.MoveDown(a, PolicyTypes.HelpDoc))
            Assert.Equal("C1,A2,B3", order())
            ' Moves within HelpDoc leave the Shipping row's sort order of 9 untouched.
            Assert.Equal("9", Policies.GetByID(other).Rows(0)("SortOrder").ToString)
        Finally
            For Each id As String In New String() {a, b, c, other}
                Policies.Delete(CInt(id))
            Next
        End Try
    End Sub

End Class
