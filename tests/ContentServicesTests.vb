Imports System.Xml

''' <summary>
''' The contact, content, data transfer, discounting and gift certificate web services as a client
''' uses them, over SOAP against the running store: each group reads, then writes and undoes what
''' it wrote (everything it makes is named "CS-..." and removed).
''' </summary>
Public Class ContentServicesTests

    ''' <summary>
    ''' The token is fetched as each test instance is built, and every call made through the helpers
    ''' below uses it.
    ''' </summary>
    Private ReadOnly token As String = Soap.Login()

    ' Calls the method with the admin token; the response envelope.
    Private Function [Call](ByVal method As String, ByVal ParamArray nameValues() As Object) As XmlDocument
        Return Soap.Call(method, token, nameValues)
    End Function

    ' Calls the method with the admin token; its result as text.
    Private Function Result(ByVal method As String, ByVal ParamArray nameValues() As Object) As String
        Return Soap.Result([Call](method, nameValues), method)
    End Function

    ' One value from the running store's database.
    Private Shared Function Store(ByVal sql As String) As String
        ' Reads one value from the store's database so the tests can check what the services
        ' wrote.
        Return TestSite.Scalar(TestSite.StoreConnection, sql)
    End Function

    <Fact>
    Public Sub ContactsReadAddressesAndKeepManufacturersAndMailingLists()
        ' Soap.Raw passes the XML as the object argument's child elements instead of as escaped
        ' text.
        Dim address As New Soap.Raw("<FirstName>Ada</FirstName><LastName>Lovelace</LastName><StreetLine1>12 Elm St</StreetLine1><City>Springfield</City>")
        Assert.Equal("Ada Lovelace, 12 Elm St, Springfield", Result("ContactServices_Addresses_ToSummaryString", "a", address))

        ' An ID of 0 asks for a new manufacturer. The response carries the assigned ID next to the
        ' true result.
        Dim created As XmlDocument = [Call]("ContactServices_Manufacturers_CreateNew", "m", New Soap.Raw("<ID>0</ID><DisplayName>CS-Acme</DisplayName><Address><City>Springfield</City></Address>"))
        Dim id As String = Soap.Value(created, "ID")
        Assert.Equal("true", Soap.Result(created, "ContactServices_Manufacturers_CreateNew"))
        Dim read As XmlDocument = [Call]("ContactServices_Manufacturers_GetManufacturer", "manufacturerID", id)
        Assert.Equal("CS-Acme Springfield", Soap.Value(read, "DisplayName") & " " & Soap.Value(read, "City"))
        Assert.Equal("true", Result("ContactServices_Manufacturers_Delete", "manufacturerID", id))
        ' Deleting through the service leaves no row with the name.
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_Manufacturer WHERE DisplayName = 'CS-Acme'"))

        Assert.Equal("true", Result("ContactServices_MailingLists_CreateNewList", "name", "CS-News", "isPrivate", 0))
        ' CreateNewList returns only true, so the new list's ID is read from the database.
        Dim listID As String = Store("SELECT ID FROM bvc_MailingList WHERE Name = 'CS-News'")
        Assert.Equal("true", Result("ContactServices_MailingLists_AddMember", "listID", listID, "emailAddress", "cs@store.example"))
        Assert.Equal("true", Result("ContactServices_MailingLists_CheckMemberShip", "listID", listID, "emailAddress", "cs@store.example"))
        ' Deleting the list also stands as the cleanup for the member added above.
        Assert.Equal("true", Result("ContactServices_MailingLists_DeleteList", "listID", listID))
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_MailingList WHERE Name = 'CS-News'"))
    End Sub

    <Fact>
    Public Sub ContentReadsCountriesAndKeepsPoliciesAndHomeBlocks()
        Assert.Equal("US", Result("ContentServices_Countries_GetISOCode", "countryCode", "en-US"))

        ' The policy service returns the new policy's ID as its result.
        Dim policyID As String = Result("ContentServices_Policies_CreateNew", "name", "CS-Policy", "description", "CS text", "policyType", "Shipping", "sortOrder", 9)
        Assert.Contains("CS text", Result("ContentServices_Policies_GetByID", "id", policyID))
        Assert.Equal("true", Result("ContentServices_Policies_Delete", "ID", policyID))
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_Policy WHERE Name = 'CS-Policy'"))

        Dim block As XmlDocument = [Call]("ContentServices_HomepageBlocks_CreateNew", "b", New Soap.Raw("<ID>0</ID><ColumnNumber>3</ColumnNumber><BlockType>CustomHtml</BlockType><SortOrder>0</SortOrder>"))
        Dim blockID As String = Soap.Value(block, "ID")
        Assert.Equal("true", Result("ContentServices_HomepageBlocks_AddItemToBlock", "bi", New Soap.Raw("<ItemContent>CS-html</ItemContent>"), "blockID", blockID))
        Assert.Equal("CS-html", Soap.Value([Call]("ContentServices_HomepageBlocks_GetByID", "id", blockID), "ItemContent"))
        Assert.Equal("true", Result("ContentServices_HomepageBlocks_Delete", "ID", blockID))
        ' Deleting the block through the service also removes its item, so no row with the item
        ' text is left.
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_HomepageBlockItem WHERE ItemContent = 'CS-html'"))
    End Sub

    <Fact>
    Public Sub DataTransferExportsAndImportsXml()
        ' Only the site content and discount sections are requested. Product tables must not
        ' appear in the export.
        Dim export As String = Result("DataTransferServices_ExportXML", "req", New Soap.Raw("<ExportSiteContent>true</ExportSiteContent><ExportDiscounts>true</ExportDiscounts>"))
        Assert.Contains("<Table Name=""bvc_Policy"">", export)
        Assert.Contains("<Table Name=""bvc_Discount""", export)
        Assert.DoesNotContain("bvc_Product", export)

        Dim xml As String = "<Export><Table Name=""bvc_SiteTerm""><Row><SiteTerm>CS-Term</SiteTerm><SiteTermValue>CS value</SiteTermValue></Row></Table></Export>"
        Try
            ' The import XML is escaped so it travels as the text of the XML element. Without
            ' escaping it would become nested SOAP elements.
            Assert.Equal("true", Result("DataTransferServices_ImportXML", "req", New Soap.Raw("<XML>" & System.Security.SecurityElement.Escape(xml) & "</XML>")))
            Assert.Equal("CS value", Store("SELECT SiteTermValue FROM bvc_SiteTerm WHERE SiteTerm = 'CS-Term'"))
        Finally
            ' The imported site term is removed even when an assertion fails.
            TestSite.Execute(TestSite.StoreConnection, "DELETE FROM bvc_SiteTerm WHERE SiteTerm = 'CS-Term'")
        End Try
    End Sub

    <Fact>
    Public Sub DiscountingReadsPricingLevelsAndKeepsSalesAndCoupons()
        ' The service returns ten pricing levels.
        Assert.Equal(10, [Call]("DiscountingServices_PricingLevels_GetAll").GetElementsByTagName("PricingLevel").Count)

        Dim sale As XmlDocument = [Call]("DiscountingServices_Sales_CreateNewSale", "saleType", "Product", "discountType", "AmountOff", "allowSaleBelowCost", False,
            "amount", 2D, "startDate", New DateTime(2020, 1, 1), "endDate", New DateTime(2020, 1, 2))
        Dim saleID As String = Soap.Value(sale, "ID")
        ' Both product IDs go as one array argument, and each becomes a row linking the product to
        ' the sale.
        Assert.Equal("true", Result("DiscountingServices_Sales_AddProductsToSale", "productID", New String() {"CS-A", "CS-B"}, "saleID", saleID))
        Assert.Equal("2", Store("SELECT COUNT(*) FROM bvc_SaleXProduct WHERE SaleID = " & CInt(saleID)))
        Assert.Equal("true", Result("DiscountingServices_Sales_DeleteSale", "saleID", saleID))
        ' Deleting the sale also removes its product rows.
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_SaleXProduct WHERE ProductID LIKE 'CS-%'"))

        Dim coupon As XmlDocument = [Call]("DiscountingServices_Discounts_CreateNew", "d", New Soap.Raw("<ID>0</ID><ApplyTo>Shipping</ApplyTo><AmountType>Percent</AmountType><Amount>50</Amount>" &
            "<StartDate>2020-01-01T00:00:00</StartDate><EndDate>2020-01-02T00:00:00</EndDate><RequiresCoupon>true</RequiresCoupon><CouponCode>CS-HALF</CouponCode>"))
        Dim discountID As String = Soap.Value(coupon, "ID")
        ' The coupon code finds the discount. Its 50 comes back with four decimal places.
        Assert.Equal("50.0000", Soap.Value([Call]("DiscountingServices_Discounts_GetDiscountForCoupon", "couponCode", "CS-HALF"), "Amount"))
        Assert.Equal("true", Result("DiscountingServices_Discounts_Delete", "discountID", discountID))
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_Discount WHERE CouponCode = 'CS-HALF'"))
    End Sub

    <Fact>
    Public Sub GiftCertificatesAreIssuedSpentAndDeleted()
        ' The certificate code is generated by the service and read from the response.
        Dim code As String = Soap.Value([Call]("PaymentServices_GiftCertificates_CreateNew", "amount", 25D, "orderNumber", 0), "CertificateID")
        Assert.Equal("true", Result("PaymentServices_GiftCertificates_UpdateAmountUsed", "certificateID", code, "amount", 5D))
        Dim gc As XmlDocument = [Call]("PaymentServices_GiftCertificates_GetCertificate", "certificateID", code)
        ' Spending 5 only raises AmountUsed; the issued amount of 25 stays as it was.
        Assert.Equal("25.0000 5.0000", Soap.Value(gc, "Amount") & " " & Soap.Value(gc, "AmountUsed"))
        Assert.Equal("true", Result("PaymentServices_GiftCertificates_DeleteCertificate", "certificateID", code))
        ' Quotes are stripped from the code before it is placed inside the SQL string literal.
        Assert.Equal("0", Store("SELECT COUNT(*) FROM bvc_GiftCertificate WHERE CertificateID = '" & code.Replace("'", "") & "'"))
    End Sub

End Class
