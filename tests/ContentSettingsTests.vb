Imports System.Linq
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The e-mail messages, styles, display and content plug-in pages over HTTP, then the filling of
''' the order update mail's templates and the choice of a store page's style sheet against the
''' test database. The page tests put back the store's settings and message texts and remove their
''' orders ("CS-...") and plug-in files.
''' </summary>
Public Class ContentSettingsTests
    Implements IDisposable

    ''' <summary>
    ''' Admin browser signed in once per test instance; Dispose also uses it to post the app
    ''' settings page after settings are written back.
    ''' </summary>
    Private ReadOnly _b As Browser
    ''' <summary>
    ''' Every setting name and value, read before the test runs, so Dispose can write back any value
    ''' a test changed.
    ''' </summary>
    Private ReadOnly _settings As DataTable
    ''' <summary>
    ''' The message rows of policy types 12 to 17, read with their IDs so Dispose can put the same
    ''' rows back exactly, IDs included.
    ''' </summary>
    Private ReadOnly _messages As DataTable

    Public Sub New()
        ' xUnit makes a new instance for each test, so the connection is set and both snapshots
        ' are read again before every test, and before the sign-in.
        Db.ConnectionString = TestSite.StoreConnection
        _settings = Db.GetTable("SELECT SettingName, SettingValue FROM bvc_WebAppSetting")
        _messages = Db.GetTable("SELECT ID, PolicyType, Name, Description, SortOrder FROM bvc_Policy WHERE PolicyType BETWEEN 12 AND 17")
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Set again before cleanup so the restore goes to the store database whatever connection
        ' the test body left in place.
        Db.ConnectionString = TestSite.StoreConnection
        OrdersAdminTests.DeleteOrders("CS-")
        ' Deleting the whole range and reinserting the snapshot both brings back edited texts and
        ' drops rows a test added to these types.
        Db.Execute("DELETE FROM bvc_Policy WHERE PolicyType BETWEEN 12 AND 17")
        For Each r As DataRow In _messages.Rows
            Db.Execute("INSERT INTO bvc_Policy (ID, PolicyType, Name, Description, SortOrder) VALUES (@p0, @p1, @p2, @p3, @p4)", r(0), r(1), r(2), r(3), r(4))
        Next
        Dim changed As Boolean = False
        ' Each UPDATE only touches a row whose value differs, so an unchanged setting reports zero
        ' rows.
        For Each r As DataRow In _settings.Rows
            ' The Execute call sits left of OrElse so it runs for every row; written as changed
            ' OrElse Execute(...), every row after the first change would be skipped and stay
            ' unrestored.
            changed = Db.Execute("UPDATE bvc_WebAppSetting SET SettingValue = @p1 WHERE SettingName = @p0 AND SettingValue <> @p1", r(0), r(1)) > 0 OrElse changed
        Next
        ' Only when some row was rewritten is the app settings page saved, the same step the
        ' affiliate test uses after writing a setting straight to the database.
        If changed Then
            _b.Get("BVAdmin/Configuration_appsettings.aspx")
            _b.Post("ImageButton1")
        End If
    End Sub

    Private Shared Function Setting(ByVal name As String) As String
        ' Reads the stored value directly from the table, not from the running site's settings.
        Return TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = '" & name & "'")
    End Function

    ''' <summary>
    ''' The newest mail holding the text that was written since the time, or Nothing.
    ''' </summary>
    Private Shared Function MailWith(ByVal text As String, ByVal since As DateTime) As String
        ' Walks the mail drop folder newest first by last write time.
        For Each f As String In IO.Directory.GetFiles("/tmp/store-mail/new").OrderByDescending(Function(n) IO.File.GetLastWriteTime(n))
            ' Files come newest first, so once one is older than since minus two seconds, every
            ' remaining file is older too and the loop stops; the margin still accepts a file
            ' stamped just before since.
            If IO.File.GetLastWriteTime(f) < since.AddSeconds(-2) Then Exit For
            Dim mail As String = IO.File.ReadAllText(f)
            ' The whole raw file is returned, headers included, so callers can check the Subject
            ' and From lines.
            If mail.Contains(text) Then Return mail
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub MessagesAreEditedAndTheOrderUpdateMailUsesThem()
        _b.Get("BVAdmin/content_messages.aspx")
        _b.Get("BVAdmin/configuration_message_orderupdate.aspx")
        ' The body template holds [[items]], which is filled by ItemField once per order line, and
        ' FormatField False asks for a plain text mail.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "FormatField", "False", "FromField", "orders@store.example", "SubjectField", "Order [[ordernumber]] news",
                                                 "BodyField", "Dear [[firstname]]: [[orderstatus]]. [[items]]Total [[grandtotal]]", "ItemField", "<[[sku]] x[[qty]]>"))
        _b.Get("BVAdmin/AdminOrderReceipt.aspx")
        Assert.Contains("Changes Saved", _b.Post("btnSave", "FromField", "staff@store.example", "BodyField", "New order [[ordernumber]]"))
        ' GROUP_CONCAT joins every type 15 description with commas, so the exact match proves a
        ' single row of that type holds the new text.
        Assert.Equal("New order [[ordernumber]]", TestSite.Scalar(TestSite.StoreConnection, "SELECT GROUP_CONCAT(Description) FROM bvc_Policy WHERE PolicyType = 15"))
        Assert.Equal("staff@store.example", Setting("AdminOrderReceiptFrom"))
        Assert.Contains("New order [[ordernumber]]</textarea>", _b.Get("BVAdmin/AdminOrderReceipt.aspx"))

        Dim id As Integer = OrdersAdminTests.NewOrder("CS-1", Now)
        ' Taken after the order exists and before the post, so MailWith ignores any mail written
        ' earlier.
        Dim since As DateTime = Now
        _b.Get("BVAdmin/orders_details.aspx?id=" & id)
        ' The action posted with value 6000 is the one that answers with the status update mail
        ' being sent.
        Assert.Contains("Order Status Update E-mail sent", _b.Post("ImageButton1", "ActionList", "6000"))
        ' The subject template "Order [[ordernumber]] news" must come out with the order number
        ' CS-1 filled in.
        Dim mail As String = MailWith("Subject: Order CS-1 news", since)
        Assert.NotNull(mail)
        Assert.Contains("From: orders@store.example", mail)
        ' Worked through the body: [[orderstatus]] becomes the three statuses joined by commas,
        ' [[items]] becomes "<OA-KITE x2>" for the single line, and [[grandtotal]] becomes $30.00.
        Assert.Contains("Dear Ada: In Process, Unpaid, Not Shipped. <OA-KITE x2>Total $30.00", mail)
    End Sub

    <Fact>
    Public Sub PickedThemeIsLinkedByStorePages()
        _b.Get("BVAdmin/configuration_styles.aspx")
        ' The finally block puts the default style sheet back even when an assertion fails.
        Try
            _b.Post("btnSelectTheme", "ThemeList", "themes/Classic/styles.css")
            Assert.Equal("themes/Classic/styles.css", Setting("StyleSheet"))
            Assert.Contains("selected=""selected"" value=""themes/Classic/styles.css""", _b.Get("BVAdmin/configuration_styles.aspx"))
            ' A new Browser is not signed in, so it sees the store as a shopper does.
            Dim shopper As New Browser
            ' The pattern allows any path before /themes/Classic/styles.css in the link's href.
            Assert.Matches("<link rel=""stylesheet""[^>]*href=""[^""]*/themes/Classic/styles.css""", shopper.Get("default.aspx"))
            Assert.Contains("font-family", shopper.Get("themes/Classic/styles.css"))
        Finally
            _b.Get("BVAdmin/configuration_styles.aspx")
            _b.Post("btnSelectTheme", "ThemeList", "styles.css")
        End Try
        ' After the restore, an anonymous shopper again gets a link to plain styles.css.
        Assert.Matches("href=""[^""]*/styles.css""", New Browser().Get("default.aspx"))
    End Sub

    <Fact>
    Public Sub ContentPluginPageLoadsModulesFromItsOwnFolderOnly()
        Dim admin As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin")
        Dim folder As String = IO.Path.Combine(admin, "content")
        ' One control goes inside plugins/admin/content and a second into its parent folder,
        ' outside the page's own folder.
        IO.Directory.CreateDirectory(folder)
        Dim outside As String = IO.Path.Combine(admin, "CsOutside.ascx")
        IO.File.WriteAllText(IO.Path.Combine(folder, "CsContent.ascx"), "<%@ Control %><p>Content plug-in here</p>")
        IO.File.WriteAllText(outside, "<%@ Control %><p>Outside plug-in here</p>")
        Try
            Assert.Contains("Content plug-in here", _b.Get("BVAdmin/PluginContent.aspx?module=CsContent.ascx"))
            ' A relative "../" name must not reach the parent folder.
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginContent.aspx?module=../CsOutside.ascx"))
            ' An escaped absolute path to the same file must not load it either.
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginContent.aspx?module=" & Uri.EscapeDataString(outside)))
        Finally
            ' Only the two files are removed; the content folder is left in place.
            IO.File.Delete(IO.Path.Combine(folder, "CsContent.ascx"))
            IO.File.Delete(outside)
        End Try
    End Sub

    <Fact>
    Public Sub OrderUpdateMailFillsItsTemplatesWithTheOrdersValues()
        ' Everything below runs through the core classes against the test database rather than
        ' over HTTP.
        TestSite.UseTestDatabase()
        ' An extra type 13 row with sort order 2 is present while the templates are written and
        ' read back by type.
        Db.Execute("INSERT INTO bvc_Policy (PolicyType, Name, Description, SortOrder) VALUES (13, 'Second', 'left over', 2)")
        Policies.UpdateDescriptionOnlyByType(PolicyTypes.OrderUpdateEmailMessage, "Hi [[firstname]] [[lastname]], [[ordernumber]] is [[orderstatus]] at [[sitename]]: [[items]]= [[grandtotal]]. [[downloads]]")
        Policies.UpdateDescriptionOnlyByType(PolicyTypes.OrderUpdateEmailMessage_ItemsSection, "[[sku]]/[[name]]/[[qty]]/[[qtyshipped]]/[[price]]/[[linetotal]];")
        Policies.UpdateDescriptionOnlyByType(PolicyTypes.OrderUpdateEmailMessage_DownloadableItemSection, "Get [[downloadlink]]")
        Assert.Equal("[[sku]]/[[name]]/[[qty]]/[[qtyshipped]]/[[price]]/[[linetotal]];", Policies.GetDescriptionOnlyByType(PolicyTypes.OrderUpdateEmailMessage_ItemsSection))
        ' Both values are kept so the finally block can restore them.
        Dim siteName As String = WebAppSettings.SiteName, subject As String = WebAppSettings.OrderUpdateSubject
        WebAppSettings.SiteName = "Cs Shop"
        WebAppSettings.OrderUpdateSubject = "[[ordernumber]] for [[firstname]]"
        WebAppSettings.OrderUpdateInHTML = False
        Dim id As Integer = OrdersAdminTests.NewOrder("CS-9", Now)
        OrdersAdminTests.AddLine(id, "CS-CORD", "Cs <Cord>", 1, 2D)
        ' Prices are formatted with {0:c} in the current culture, so the expected text follows the
        ' same currency format the mail uses.
        Dim c As Func(Of Decimal, String) = Function(d) String.Format("{0:c}", d)
        Try
            Dim m As System.Web.Mail.MailMessage = MailServices.GetOrderEmail(OrderServices.GetExistingOrder(id), Orders.OrderEmailType.StatusUpdate)
            Assert.Equal("CS-9 for Ada", m.Subject)
            Assert.Equal("ada@example.com", m.To)
            Assert.Equal(System.Web.Mail.MailFormat.Text, m.BodyFormat)
            ' [[items]] repeats the item template for each line in order, each ending in ";": 2 ×
            ' 12.50 gives a line total of 25.00 and 1 × 2.00 gives 2.00. [[qtyshipped]] is 0, and
            ' the name is not escaped in a text mail; [[downloads]] is empty with no download key,
            ' so the body ends in ". ".
            Assert.Equal("Hi Ada Lovelace, CS-9 is In Process, Unpaid, Not Shipped at Cs Shop: OA-KITE/Oa Kite/2/0/" & c(12.5D) & "/" & c(25D) & ";CS-CORD/Cs <Cord>/1/0/" & c(2D) & "/" & c(2D) & ";= " & c(32D) & ". ", m.Body)

            ' Names are escaped in an HTML mail; an order with files to download gets the download section.
            WebAppSettings.OrderUpdateInHTML = True
            ' Giving the order a download key makes [[downloads]] fill in the "Get
            ' [[downloadlink]]" template, which links to the site's standard root plus
            ' downloadFiles.aspx?key=k1.
            Db.Execute("UPDATE bvc_Order SET DownloadKey = 'k1' WHERE ID = @p0", id)
            m = MailServices.GetOrderEmail(OrderServices.GetExistingOrder(id), Orders.OrderEmailType.StatusUpdate)
            Assert.Contains("CS-CORD/Cs &lt;Cord&gt;/1", m.Body)
            Assert.EndsWith(". Get " & WebAppSettings.SiteStandardRoot & "downloadFiles.aspx?key=k1", m.Body)
            ' With a blank user name, GetOrderEmail returns Nothing instead of a message.
            Db.Execute("UPDATE bvc_Order SET UserName = '' WHERE ID = @p0", id)
            Assert.Null(MailServices.GetOrderEmail(OrderServices.GetExistingOrder(id), Orders.OrderEmailType.StatusUpdate))
        Finally
            OrdersAdminTests.DeleteOrders("CS-")
            WebAppSettings.SiteName = siteName
            WebAppSettings.OrderUpdateSubject = subject
        End Try
    End Sub

    <Fact>
    Public Sub ShoppersReferredByAnAffiliateGetItsThemeWhenAffiliateThemesAreAllowed()
        ' CreateNew fills in themed.ID, which is used for the referral link and for cleanup.
        Dim themed As New Contacts.Affiliate With {.DisplayName = "Cs Themed", .StyleSheet = "themes/Contrast/styles.css"}
        ContactServices.Affiliates.CreateNew(themed)
        Try
            Dim referred As New Browser
            ' The query string key comes from the AffiliateQueryStringName setting; while
            ' affiliate themes are off, the referred shopper still gets plain styles.css.
            Assert.Matches("href=""[^""]*/styles.css""", referred.Get("default.aspx?" & Setting("AffiliateQueryStringName") & "=" & themed.ID))
            ' The same browser, now without the query string, still shows no theme folder.
            Assert.DoesNotMatch("href=""[^""]*/themes/", referred.Get("default.aspx"))
            ' Written straight to the table and then picked up through the settings save; the
            ' setting snapshot puts it back in Dispose.
            Db.Execute("UPDATE bvc_WebAppSetting SET SettingValue = '1' WHERE SettingName = 'AllowAffiliateThemes'")
            _b.Get("BVAdmin/Configuration_appsettings.aspx")
            _b.Post("ImageButton1")
            ' The same browser, with no query string, now gets the affiliate's Contrast sheet, so
            ' the referral is remembered across requests.
            Assert.Matches("href=""[^""]*/themes/Contrast/styles.css""", referred.Get("default.aspx"))
            ' A shopper with no referral still gets no theme.
            Assert.DoesNotMatch("href=""[^""]*/themes/", New Browser().Get("default.aspx"))
        Finally
            ' Referral rows are deleted before the affiliate row they point to.
            Db.Execute("DELETE FROM bvc_AffiliateReferral WHERE AffiliateID = @p0", themed.ID)
            Db.Execute("DELETE FROM bvc_Affiliate WHERE ID = @p0", themed.ID)
        End Try
    End Sub

End Class
