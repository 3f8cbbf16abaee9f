Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices

''' <summary>
''' The store's settings pages over HTTP: orders, inventory, returns, contact, fraud, payment and
''' the card processor, shipping methods and carriers, taxes, countries, export and the settings
''' plug-in page. Each test leaves the store's settings as it found them: the pages it changed are
''' posted back as they were first shown, then any setting still different is written back.
''' </summary>
Public Class SettingsAdminTests
    Implements IDisposable

    ''' <summary>
    ''' _undo holds one restoring post per opened page, newest first. _settings is every setting as
    ''' it stood before the test.
    ''' </summary>
    Private ReadOnly _b As Browser
    Private ReadOnly _undo As New List(Of Action)
    Private ReadOnly _settings As DataTable

    Public Sub New()
        TorriTra.IXNOTRO.DataLayer.Db.ConnectionString = TestSite.StoreConnection
        ' The snapshot is taken before signing in or posting any page, so Dispose can return each
        ' setting to its starting value.
        _settings = TorriTra.IXNOTRO.DataLayer.Db.GetTable("SELECT SettingName, SettingValue FROM bvc_WebAppSetting")
        _b = AdminTests.SignIn("admin@store.example", "password")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test may have turned redirects off, and the restoring posts should behave as normal
        ' page visits.
        _b.FollowRedirects = True
        ' The page posts run first, and the snapshot comparison follows to write back any setting
        ' those posts did not return to its old value.
        For Each undo As Action In _undo
            undo()
        Next
        For Each r As DataRow In _settings.Rows
            ' The SettingValue <> @p1 condition updates only rows that changed.
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p1 WHERE SettingName = @p0 AND SettingValue <> @p1", r(0), r(1))
        Next
    End Sub

    ''' <summary>
    ''' Opens the page; when the test ends it is posted back as shown now, with the button and fields.
    ''' </summary>
    Private Function Open(ByVal page As String, ByVal undoButton As String, ByVal ParamArray undoFields() As String) As String
        ' Keeps the page's HTML and URL as first shown. The restoring action puts them back into
        ' the browser, so its post carries this page's original form values.
        Dim html As String = _b.Get(page), url As String = _b.Url
        ' Inserting at 0 makes pages opened later get restored first, in the reverse of the order
        ' they were opened.
        _undo.Insert(0, Sub()
                            _b.Html = html : _b.Url = url
                            ' undoFields are name and value pairs that override what the shown
                            ' page would post, for fields whose shown value would not post back as
                            ' stored.
                            _b.Post(undoButton, undoFields)
                        End Sub)
        Return html
    End Function

    Private Shared Function Setting(ByVal name As String) As String
        Return TestSite.Scalar(TestSite.StoreConnection, "SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = '" & name & "'")
    End Function

    Private Function Input(ByVal id As String) As String
        ' Finds the input whose name ends with id as a whole word, which allows the prefixes
        ' ASP.NET adds to control names. It returns empty text when there is none.
        Return Regex.Match(_b.Html, "<input[^>]*name=""[^""]*\b" & Regex.Escape(id) & """[^>]*>").Value
    End Function

    ''' <summary>
    ''' The __doPostBack target of the link with the text in the table row that shows rowText.
    ''' </summary>
    Private Function RowLink(ByVal rowText As String, ByVal linkText As String) As String
        ' Matches from rowText to the first link named linkText before the row's closing tag.
        ' Singleline lets the match cross line breaks.
        Return Regex.Match(_b.Html, Regex.Escape(rowText) & "(?:(?!</tr>).)*?__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">" & linkText & "<", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub OrderInventoryAndReturnSettingsAreShownAndSaved()
        Open("BVAdmin/configuration_orders.aspx", "btnSave")
        ' Nothing unticks the merge checkbox. The step numbers are posted with the low one larger
        ' than the high one.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "OrderMinimumAmountField", "12.5", "OrderNumberStepLow", "9", "OrderNumberStepHigh", "3", "chkMergeCartItems", Nothing))
        Assert.Equal("12.5", Setting("OrderMinimumAmount"))
        ' The posted 9 and 3 are stored swapped, low 3 and high 9, and merging is stored as 0.
        Assert.Equal("3 9 0", Setting("OrderNumberStepLow") & " " & Setting("OrderNumberStepHigh") & " " & Setting("MergeCartItems"))
        _b.Get("BVAdmin/configuration_orders.aspx")
        Assert.Contains("value=""12.5""", Input("OrderMinimumAmountField"))
        Assert.DoesNotContain("checked", Input("chkMergeCartItems"))

        Open("BVAdmin/configuration_inventory.aspx", "btnSave")
        ' The email is posted with spaces around it and must be stored trimmed.
        _b.Post("btnSave", "InventoryLowHoursField", "36", "InventoryLowEmailField", " stock@store.example ")
        Assert.Equal("36 stock@store.example", Setting("InventoryLowHours") & " " & Setting("InventoryLowEmail"))
        _b.Get("BVAdmin/configuration_inventory.aspx")
        Assert.Contains("value=""36""", Input("InventoryLowHoursField"))

        Open("BVAdmin/returns.2.aspx", "btnSave")
        ' Ticking the box stores ReturnFormAllowed as "1".
        Assert.Contains("Changes Saved!", _b.Post("btnSave", "chkReturnFormAllowed", "on", "ReturnFormEmailField", "returns@store.example"))
        Assert.Equal("1 returns@store.example", Setting("ReturnFormAllowed") & " " & Setting("ReturnFormEmail"))
        _b.Get("BVAdmin/returns.2.aspx")
        Assert.Contains("checked", Input("chkReturnFormAllowed"))
        Assert.Contains("value=""returns@store.example""", Input("ReturnFormEmailField"))
    End Sub

    <Fact>
    Public Sub ContactPageSavesTheStoresAddressAndOtherContactInformation()
        ' The other contact information lives in the type 10 policy row as a text area, so its
        ' stored text is read first and handed to Open for the restoring post.
        Dim other As String = TestSite.Scalar(TestSite.StoreConnection, "SELECT Description FROM bvc_Policy WHERE PolicyType = 10")
        Open("BVAdmin/content_contact.aspx", "btnSave", "OtherContactInfo", other)
        Assert.Contains("Changes Saved", _b.Post("btnSave", "Copyright", "Cs Garden Co", "ContactEmail", "shop@store.example", "address1Field", "12 Elm St", "cityField", "Springfield", "OtherContactInfo", "Open nine to five."))
        Assert.Equal("Cs Garden Co shop@store.example", Setting("Copyright") & " " & Setting("ContactEmail"))
        Assert.Equal("12 Elm St, Springfield", Setting("ContactAddressStreetLine1") & ", " & Setting("ContactAddressCity"))
        Assert.Equal("Open nine to five.", TestSite.Scalar(TestSite.StoreConnection, "SELECT Description FROM bvc_Policy WHERE PolicyType = 10"))
        _b.Get("BVAdmin/content_contact.aspx")
        Assert.Contains("value=""Springfield""", Input("cityField"))
        Assert.Contains("Open nine to five.</textarea>", _b.Html)
    End Sub

    <Fact>
    Public Sub FraudListsTakeAndDropAnEmailDomainAndIpAddress()
        ' Adds up the three list counts as text: 3 when every entry is present and 0 when all are
        ' gone.
        Const Listed As String = "SELECT CAST((SELECT COUNT(*) FROM bvc_FraudEmailAddress WHERE EmailAddress = 'crook@fraud.example') + " & _
            "(SELECT COUNT(*) FROM bvc_FraudDomainName WHERE DomainName = 'fraud.example') + (SELECT COUNT(*) FROM bvc_FraudIPAddress WHERE IPAddress = '10.9.8.7') AS CHAR)"
        _b.Get("BVAdmin/configuration_fraud.aspx")
        Try
            ' The email is posted in mixed case with spaces and must appear listed lowercased and
            ' trimmed.
            _b.Post("btnNewEmail", "EmailField", " Crook@Fraud.example ")
            _b.Post("btnNewDomain", "DomainField", "fraud.example")
            _b.Post("btnNewIP", "IPField", "10.9.8.7")
            Assert.Contains(">crook@fraud.example</option>", _b.Html)
            Assert.Equal("3", TestSite.Scalar(TestSite.StoreConnection, Listed))
            _b.Post("btnDeleteEmail", "lstEmail", "crook@fraud.example")
            _b.Post("btnDeleteDomain", "lstDomain", "fraud.example")
            _b.Post("btnDeleteIP", "lstIP", "10.9.8.7")
            Assert.DoesNotContain("fraud.example<", _b.Html)
            Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, Listed))
        Finally
            ' Removes the entries again in case a delete step failed partway.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_FraudEmailAddress WHERE EmailAddress = 'crook@fraud.example'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_FraudDomainName WHERE DomainName = 'fraud.example'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_FraudIPAddress WHERE IPAddress = '10.9.8.7'")
        End Try
    End Sub

    <Fact>
    Public Sub PaymentPageEnablesMethodsAndCards()
        Open("BVAdmin/configuration_payment.aspx", "btnSave")
        ' A card list item counts as ticked when the post sends the value of its input (the card's ID).
        Assert.Contains("value=""1""", Input("lstCards$0"))
        ' Card list item 0 (ID 1) is unticked with Nothing, and item 4 is ticked by sending its ID
        ' 5. PayPal is switched on and fax off.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "lstCards$0", Nothing, "lstCards$4", "5", "chkPayPalAllowed", "on", "chkFax", Nothing, "PayPalUsername", "pay@store.example"))
        ' The cards' Active flags must now read 0 for card 1 and 1 for card 5.
        Assert.Equal("0 1", TestSite.Scalar(TestSite.StoreConnection, "SELECT CONCAT((SELECT Active FROM bvc_PaymentCard WHERE ID = 1), ' ', (SELECT Active FROM bvc_PaymentCard WHERE ID = 5))"))
        Assert.Equal("1 0 pay@store.example", Setting("PaymentEnabledPayPal") & " " & Setting("PaymentEnabledFax") & " " & Setting("PayPalUsername"))
        _b.Get("BVAdmin/configuration_payment.aspx")
        Assert.DoesNotContain("checked", Input("lstCards$0"))
        Assert.Contains("checked", Input("lstCards$4"))
        Assert.Contains("checked", Input("chkPayPalAllowed"))
    End Sub

    <Fact>
    Public Sub CardProcessorIsListedAndItsEditorSavesItsSetting()
        Const Message As String = "SELECT SettingValue FROM bvc_ComponentSetting WHERE ComponentID = 'TestCardProcessor' AND SettingName = 'DeclineMessage'"
        ' When no row existed, original is Nothing, and Finally deletes the row the save created
        ' instead of writing a value back.
        Dim original As String = TestSite.Scalar(TestSite.StoreConnection, Message)
        Try
            _b.Get("BVAdmin/configuration_payment_methods.aspx")
            Assert.Contains("Test Card Processor", _b.Html)
            ' The editor's address is taken from the link on the list page rather than built by
            ' the test.
            _b.Get("BVAdmin/" & Regex.Match(_b.Html, "href=""(configuration_payment_methods_editccprocessor\.aspx\?componentID=TestCardProcessor)""").Groups(1).Value)
            Assert.Contains("Store stand-in", _b.Html)
            ' The message is posted with spaces around it and stored trimmed; the save returns to
            ' the list of methods.
            _b.Post("btnSave", "DeclineMessageField", " Card refused by the test. ")
            Assert.EndsWith("configuration_payment_methods.aspx", _b.Url)
            Assert.Equal("Card refused by the test.", TestSite.Scalar(TestSite.StoreConnection, Message))
            _b.Get("BVAdmin/configuration_payment_methods_editccprocessor.aspx?componentID=TestCardProcessor")
            Assert.Contains("value=""Card refused by the test.""", Input("DeclineMessageField"))
        Finally
            If original Is Nothing Then
                TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_ComponentSetting WHERE ComponentID = 'TestCardProcessor' AND SettingName = 'DeclineMessage'")
            Else
                TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_ComponentSetting SET SettingValue = @p0 WHERE ComponentID = 'TestCardProcessor' AND SettingName = 'DeclineMessage'", original)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub ShippingPageSavesTheHandlingFee()
        ' A text area is posted as written, so the message goes back as stored.
        Dim message As String = Setting("ShippingNoAvailableMethodsMessage")
        Open("BVAdmin/configuration_shipping.aspx", "btnSave", "ShippingNoAvailableMethodsMessageField", message)
        ' The message is posted unchanged, so the save alters only the handling fee fields.
        Assert.Contains("Changes Saved", _b.Post("btnSave", "HandlingFee", "2.50", "HandlingFeeType", "3", "chkTax", "on", "ShippingNoAvailableMethodsMessageField", message))
        ' The value is compared as a decimal so that however many decimals the setting holds, it
        ' equals 2.5; the page shows it as 2.50.
        Assert.Equal(2.5D, CDec(Setting("HandlingFee")))
        Assert.Equal("3 1", Setting("HandlingFeeType") & " " & Setting("ChargeTaxOnShipping"))
        _b.Get("BVAdmin/configuration_shipping.aspx")
        Assert.Contains("value=""2.50""", Input("HandlingFee"))
        ' The radio button with value 3 must come back checked.
        Assert.Contains("checked", Regex.Match(_b.Html, "<input[^>]*name=""HandlingFeeType"" value=""3""[^>]*>").Value)
    End Sub

    <Fact>
    Public Sub ShippingMethodIsAddedWithALevelEditedAndDeleted()
        Dim message As String = Setting("ShippingNoAvailableMethodsMessage")
        _b.Get("BVAdmin/configuration_shipping.aspx")
        ' Adding a method redirects to its editor, whose URL carries the new method's ID. The
        ' stored message goes with the post.
        _b.Post("btnAddShipMethod", "ShippingNoAvailableMethodsMessageField", message)
        Dim id As String = Regex.Match(_b.Url, "configuration_shipping_edit\.aspx\?id=(\d+)").Groups(1).Value
        Try
            Assert.Contains("value=""New Ship Method""", Input("inName"))
            ' Switching the type list to 3 posts back as its own event, and the page then offers
            ' weight levels.
            _b.Post(Nothing, "__EVENTTARGET", "lstType", "lstType", "3")
            Assert.Contains("When weight is greater than", _b.Post("AddNewLevelButton"))
            ' Edits the new level's row, shown at 0.00, then posts that row's Update link with a
            ' total of 2.5 and a charge of 7.25.
            _b.Post(Nothing, "__EVENTTARGET", RowLink(">0.00</span>", "Edit"))
            Assert.Contains(">2.50</span>", _b.Post(Nothing, "__EVENTTARGET", RowLink("TotalBox", "Update"), "TotalBox", "2.5", "ChargeBox", "7.25"))
            ' The name is posted padded and must be stored trimmed. The adjustment is stored with
            ' four decimals, hence the expected "1.5000".
            _b.Post("btnSave", "inName", " Sp Ground ", "AdjustmentField", "1.5", "AdjustmentTypeField", "2")
            Assert.EndsWith("configuration_shipping.aspx", _b.Url)
            Assert.Equal("Sp Ground 3 1.5000 2", TestSite.Scalar(TestSite.StoreConnection, "SELECT CONCAT_WS(' ', Name, Type, Adjustment, AdjustmentType) FROM bvc_ShippingMethod WHERE ID = " & id))
            ' The level keeps the total as posted and the charge with four decimals.
            Assert.Equal("2.5 7.2500", TestSite.Scalar(TestSite.StoreConnection, "SELECT GROUP_CONCAT(CONCAT(Total, ' ', Charge)) FROM bvc_ShippingMethodLevel WHERE ShippingMethodID = " & id))
            ' Finds the edit button that follows the method's name on the shipping list. The lazy
            ' match takes the nearest button after the name.
            _b.Post(Regex.Match(_b.Html, ">Sp Ground<.*?name=""([^""]*EditButton)""", RegexOptions.Singleline).Groups(1).Value, "ShippingNoAvailableMethodsMessageField", message)
            Assert.Contains("selected=""selected"" value=""3"">By Total Weight", _b.Html)
            _b.Post("btnSave", "inName", "Sp Weight Ground")
            Assert.Equal("Sp Weight Ground", TestSite.Scalar(TestSite.StoreConnection, "SELECT Name FROM bvc_ShippingMethod WHERE ID = " & id))
            ' Deleting from the list must remove the method and its levels, so the summed count is
            ' 0.
            _b.Post(Regex.Match(_b.Html, ">Sp Weight Ground<.*?name=""([^""]*DeleteButton)""", RegexOptions.Singleline).Groups(1).Value, "ShippingNoAvailableMethodsMessageField", message)
            Assert.DoesNotContain("Sp Weight Ground", _b.Html)
            Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST((SELECT COUNT(*) FROM bvc_ShippingMethod WHERE ID = " & id & ") + (SELECT COUNT(*) FROM bvc_ShippingMethodLevel WHERE ShippingMethodID = " & id & ") AS CHAR)"))
        Finally
            ' Deletes the method through ShipMethod whether the test passed or not.
            Dim method As New Shipping.ShipMethod
            method.DeleteMethod(id)
        End Try
    End Sub

    <Fact>
    Public Sub UpsLicencePageShowsTheRefusalAndUspsSettingsSave()
        _b.Get("BVAdmin/configuration_Shipping_UPS_License.aspx")
        Assert.Contains("UPS ONLINE TOOLS LICENSE AGREEMENT", _b.Html)
        ' Accepting without answering the contact question is refused with a request to choose.
        Assert.Contains("Please select yes or no", _b.Post("btnAccept", "inCompany", "Ul Garden Supplies"))
        ' ContactMe is the radio group and rbContactYes its chosen value. The answer reports the
        ' refusal with its error code, and no licence setting is stored.
        _b.Post("btnAccept", "ContactMe", "rbContactYes", "inCompany", "Ul Garden Supplies", "inUPSAccountNumber", "A1B2C3")
        Assert.Contains("no licence was granted to Ul Garden Supplies (UPS account A1B2C3).<br>ErrorCode:250000", _b.Html)
        Assert.Equal("", Setting("ShippingUpsLicense"))

        ' Opened through Open, so the restoring post puts the old username, password and server
        ' back.
        Open("BVAdmin/configuration_shipping_USPS.aspx", "btnSave")
        Assert.Contains("Changes Saved", _b.Post("btnSave", "USPSUsername", "uspsuser", "USPSPassword", "uspspass", "USPSServer", "http://production.shippingapis.com/ShippingAPI.dll"))
        Assert.Equal("uspsuser uspspass", Setting("ShippingUSPostalUsername") & " " & Setting("ShippingUSPostalPassword"))
        _b.Get("BVAdmin/configuration_shipping_USPS.aspx")
        Assert.Contains("value=""uspsuser""", Input("USPSUsername"))
    End Sub

    <Fact>
    Public Sub FedExMeterRequestReachesTheStandInAndSavesTheMeterNumber()
        ' The request log is written by the services project that lives beside the site's source,
        ' one record per meter request.
        Dim log As String = IO.Path.Combine(TestSite.SrcPath, "..", "stubs", "services", "App_Data", "fedex-meter-requests.txt")
        Open("BVAdmin/configuration_shipping_FedEx.aspx", "btnSave")
        _b.Get("BVAdmin/fedexmeter.aspx")
        _b.Post("btnGo", "AccountNumber", "510087020", "ContactName", "Fm Tester", "Address", "1 Main St", "CityName", "Memphis", "StateCode", "TN",
                "PostalCode", "38118", "CountryCode", "US", "PhoneNumber", "(901) 555-0100")
        ' The meter number is read from the success message. It must not be empty and must be the
        ' value saved in the settings.
        Dim meter As String = Regex.Match(_b.Html, "Got New Meter Number (\d+)!").Groups(1).Value
        Assert.NotEqual("", meter)
        Assert.Equal(meter, Setting("FedExMeterNumber"))
        Dim record As String = IO.File.ReadAllText(log).TrimEnd()
        ' Keeps only the last record, which begins at its final "time: " line.
        record = record.Substring(record.LastIndexOf("time: "))
        Assert.Contains("account: 510087020" & vbLf & "person: Fm Tester" & vbLf & "postalCode: 38118" & vbLf & "result: meter number " & meter, record)
        ' The phone number is posted with punctuation and must be sent as digits only.
        Assert.Contains("<PhoneNumber>9015550100</PhoneNumber>", record)
    End Sub

    <Fact>
    Public Sub TaxRateIsAddedAndDeleted()
        _b.Get("BVAdmin/configuration_taxes.aspx")
        ' With redirects off, the URL after the add step still holds the new tax's ID.
        _b.FollowRedirects = False
        _b.Post("btnAddTax")
        Dim id As String = Regex.Match(_b.Url, "configuration_taxes_edit\.aspx\?mode=new&id=(\d+)").Groups(1).Value
        Try
            ' A new tax starts as country en-US, region 0 and rate 0.
            Assert.Equal("en-US 0 0.0000", TestSite.Scalar(TestSite.StoreConnection, "SELECT CONCAT_WS(' ', CountryCode, RegionID, Rate) FROM bvc_Tax WHERE ID = " & id))
            _b.FollowRedirects = True
            _b.Get("BVAdmin/configuration_taxes.aspx")
            ' Takes the rows for the United States with all postal codes. The last row is the tax
            ' just added, and its first postback link deletes it.
            Dim rows As MatchCollection = Regex.Matches(_b.Html, ">United States<(?:(?!</tr>).)*?All Zip/Postal Codes(?:(?!</tr>).)*?__doPostBack\(&#39;([^&]*)&#39;", RegexOptions.Singleline)
            _b.Post(Nothing, "__EVENTTARGET", rows(rows.Count - 1).Groups(1).Value)
            Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, "SELECT CAST(COUNT(*) AS CHAR) FROM bvc_Tax WHERE ID = " & id))
        Finally
            ' Deletes the tax in case the delete through the page failed.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Tax WHERE ID = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub CountryIsDeactivatedAndRegionsAreAddedAndDeleted()
        Const Albania As String = "SELECT CAST(Active AS CHAR) FROM bvc_Country WHERE Code = 'sq-AL'"
        Try
            _b.Get("BVAdmin/countries.aspx")
            ' Finds the checkbox name by the cell naming the country directly after it.
            Dim box As String = Regex.Match(_b.Html, "name=""([^""]*chkActive)""[^>]*/></td><td>Albania<").Groups(1).Value
            ' Posting Nothing for the box unticks it, which saves the country as inactive.
            Assert.Contains("Changes Saved", _b.Post("btnSaveChanges", box, Nothing))
            Assert.Equal("0", TestSite.Scalar(TestSite.StoreConnection, Albania))
            Assert.DoesNotContain("checked", Regex.Match(_b.Html, "<input[^>]*name=""" & Regex.Escape(box) & """[^>]*>").Value)
            _b.Post("btnSaveChanges", box, "on")
            Assert.Equal("1", TestSite.Scalar(TestSite.StoreConnection, Albania))

            _b.Get("BVAdmin/countries_regions.aspx?countryid=en-AQ")
            ' The region is stored with its abbreviation under the country whose ID was in the
            ' URL.
            Assert.Contains("Added: Rg Ice Shelf", _b.Post("btnAddNewRegion", "inName", "Rg Ice Shelf", "inAbbreviation", "RIS"))
            Assert.Equal("RIS en-AQ", TestSite.Scalar(TestSite.StoreConnection, "SELECT CONCAT_WS(' ', Abbreviation, CountryCode) FROM bvc_Region WHERE Name = 'Rg Ice Shelf'"))
            _b.Post(Nothing, "__EVENTTARGET", RowLink("Rg Ice Shelf", "Delete"))
            Assert.DoesNotContain("<td>Rg Ice Shelf</td>", _b.Html)
            ' Once deleted, no region row with that name is left.
            Assert.Null(TestSite.Scalar(TestSite.StoreConnection, "SELECT Name FROM bvc_Region WHERE Name = 'Rg Ice Shelf'"))
        Finally
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_Country SET Active = 1 WHERE Code = 'sq-AL'")
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_Region WHERE Name = 'Rg Ice Shelf'")
        End Try
    End Sub

    <Fact>
    Public Sub ExportedCatalogImportsADeletedProductBack()
        ' Deleting first lets a rerun create the product anew.
        Products.Delete("EXP-1")
        Products.CreateNewProduct(New Catalog.Product With {.ID = "EXP-1", .ProductName = "Exp Storm Lantern", .SitePrice = 12.5D, .Status = Catalog.ProductStatus.Active})
        Try
            _b.Get("BVAdmin/configuration_export.aspx")
            ' Only products are ticked, so the export holds no category table.
            _b.Post("ImageButton1", "chkProducts", "on")
            ' The exported XML is written HTML-encoded inside a text area and is decoded before
            ' use.
            Dim xml As String = Net.WebUtility.HtmlDecode(Regex.Match(_b.Html, "<textarea[^>]*>(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value)
            Assert.Contains("<ID>EXP-1</ID>", xml)
            Assert.DoesNotContain("bvc_Category""", xml)
            Products.Delete("EXP-1")
            Assert.Null(Products.GetProduct("EXP-1"))
            ' Importing the exported XML must recreate the deleted product with its name and
            ' price.
            Assert.True(DataTransferServices.ImportXML(New DataTransfer.XMLImportRequest With {.XML = xml}))
            Dim p As Catalog.Product = Products.GetProduct("EXP-1")
            Assert.Equal("Exp Storm Lantern", p.ProductName)
            Assert.Equal(12.5D, p.SitePrice)
        Finally
            Products.Delete("EXP-1")
        End Try
    End Sub

    <Fact>
    Public Sub SettingsPluginPageLoadsModulesFromItsOwnFolderOnly()
        Dim admin As String = IO.Path.Combine(TestSite.SrcPath, "plugins", "admin")
        Dim folder As String = IO.Path.Combine(admin, "settings")
        ' The test module goes into the settings folder, and a second module goes one level up in
        ' the admin plug-ins folder.
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "TestSettings.ascx"), "<%@ Control %><p>Settings plug-in here</p>")
        IO.File.WriteAllText(IO.Path.Combine(admin, "TestOutside.ascx"), "<%@ Control %><p>Outside plug-in here</p>")
        Try
            Assert.Contains("Settings plug-in here", _b.Get("BVAdmin/PluginSettings.aspx?module=TestSettings.ascx"))
            ' A module path with "../" must not load the control placed outside the settings
            ' folder.
            Assert.DoesNotContain("Outside plug-in here", _b.Get("BVAdmin/PluginSettings.aspx?module=../TestOutside.ascx"))
        Finally
            IO.File.Delete(IO.Path.Combine(folder, "TestSettings.ascx"))
            IO.File.Delete(IO.Path.Combine(admin, "TestOutside.ascx"))
        End Try
    End Sub

End Class
