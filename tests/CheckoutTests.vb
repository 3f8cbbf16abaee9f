Imports System.Linq
Imports System.Text.RegularExpressions
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.DataLayer

''' <summary>
''' The cart, the checkout steps and the customer's account over HTTP against the running store:
''' cart lines and the stock limit, checkout login, address, shipping and payment, the account
''' pages (login, forgot password, wish list, order details, tracking, returns, gift certificates,
''' affiliates) and PayPal's payment notice. Each test removes its products, shoppers, orders and
''' offers (all named "CK"/"Ck"), and puts back the store settings it changed.
''' </summary>
Public Class CheckoutTests
    Implements IDisposable

    ''' <summary>
    ''' Every shopper made by NewShopper gets this password, and SignIn and the checkout login posts
    ''' reuse it.
    ''' </summary>
    Private Const Password As String = "ck-pass-1"
    ''' <summary>
    ''' A snapshot of every store setting taken before the test runs. Dispose compares against it
    ''' and writes back any value that changed.
    ''' </summary>
    Private ReadOnly _settings As DataTable
    ''' <summary>
    ''' Set by UseSettings. Dispose restores and reloads the settings only when this is true, so a
    ''' test that changes nothing skips the admin round trip.
    ''' </summary>
    Private _settingsChanged As Boolean = False

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this constructor and Dispose bracket every
    ''' test. First the settings are snapshotted, then Cleanup removes leftovers from an earlier run
    ''' that stopped part way.
    ''' </summary>
    Public Sub New()
        ' Db's connection is set here, and again in Dispose, so the snapshot and Cleanup queries
        ' run against the store's database.
        Db.ConnectionString = TestSite.StoreConnection
        _settings = Db.GetTable("SELECT SettingName, SettingValue FROM bvc_WebAppSetting")
        Cleanup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.ConnectionString = TestSite.StoreConnection
        Cleanup()
        If _settingsChanged Then
            ' LastOrderNumber is left where the tests moved it. Placed orders advance it, and
            ' writing the snapshot back would set the counter below numbers already issued.
            For Each r As DataRow In _settings.Rows.Cast(Of DataRow).Where(Function(x) x(0).ToString <> "LastOrderNumber")
                ' The SettingValue <> @p1 condition updates only rows that differ, so unchanged
                ' settings are not rewritten.
                TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p1 WHERE SettingName = @p0 AND SettingValue <> @p1", r(0), r(1))
            Next
            ReloadSettings()
        End If
    End Sub

    ''' <summary>
    ''' Deletes run children first: an order's line items, payments and coupons before the order,
    ''' and a user's addresses and wish list before the user. Orders are found by a CK- number, by a
    ''' CK- product on a line, or by a ck- shopper. The last two catch carts that never received a
    ''' number.
    ''' </summary>
    Private Shared Sub Cleanup()
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Order WHERE OrderNumber LIKE 'CK-%' OR ID IN (SELECT OrderID FROM bvc_LineItem WHERE ProductID LIKE 'CK-%') " & _
                                             "OR UserID IN (SELECT ID FROM bvc_User WHERE UserName LIKE 'ck-%')").Rows
            For Each t As String In New String() {"bvc_LineItem", "bvc_OrderPayment", "bvc_OrderCoupon"}
                Db.Execute("DELETE FROM " & t & " WHERE OrderID = @p0", r("ID"))
            Next
            Db.Execute("DELETE FROM bvc_Order WHERE ID = @p0", r("ID"))
        Next
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_User WHERE UserName LIKE 'ck-%'").Rows
            Db.Execute("DELETE FROM bvc_UserAddress WHERE UserID = @p0", r("ID"))
            Db.Execute("DELETE FROM bvc_WishList WHERE UserID = @p0", r("ID"))
            MembershipServices.DeleteUserByID(CInt(r("ID")))
        Next
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_Product WHERE ID LIKE 'CK-%'").Rows
            Products.Delete(r("ID").ToString)
        Next
        ' Shipping methods named "Ck ..." are removed through ShipMethod.DeleteMethod, one ID at a
        ' time, not with a bulk DELETE.
        For Each r As DataRow In Db.GetTable("SELECT ID FROM bvc_ShippingMethod WHERE Name LIKE 'Ck %'").Rows
            Dim m As New Shipping.ShipMethod
            m.DeleteMethod(r("ID").ToString)
        Next
        Db.Execute("DELETE FROM bvc_Discount WHERE CouponCode LIKE 'CK%'")
        Db.Execute("DELETE FROM bvc_GiftCertificate WHERE CertificateID LIKE 'ck-%'")
        ' Referrals are removed before the affiliates they point to through AffiliateID.
        Db.Execute("DELETE FROM bvc_AffiliateReferral WHERE AffiliateID IN (SELECT ID FROM bvc_Affiliate WHERE DisplayName LIKE 'Ck %')")
        Db.Execute("DELETE FROM bvc_Affiliate WHERE DisplayName LIKE 'Ck %'")
        Db.Execute("DELETE FROM bvc_ProductFileDownload WHERE DownloadKey LIKE 'ck-%'")
        Db.Execute("DELETE FROM bvc_ProductFile WHERE ProductID LIKE 'CK-%'")
    End Sub

    ''' <summary>
    ''' Writes the store settings (name, value, ...) and has the running store load them; Dispose
    ''' puts them back.
    ''' </summary>
    Private Sub UseSettings(ByVal ParamArray nameValues() As String)
        ' The arguments are read in pairs, stopping at Length - 2, so a trailing name with no
        ' value is ignored. For example, four items give i = 0 and i = 2.
        For i As Integer = 0 To nameValues.Length - 2 Step 2
            TestSite.Execute(TestSite.StoreConnection, "UPDATE bvc_WebAppSetting SET SettingValue = @p1 WHERE SettingName = @p0", nameValues(i), nameValues(i + 1))
        Next
        ' The flag is set before the reload, so Dispose still restores the snapshot if the reload
        ' throws.
        _settingsChanged = True
        ReloadSettings()
    End Sub

    Private Shared Sub ReloadSettings()
        ' Signs in as the store admin and posts the save button on the app settings page. The
        ' tests rely on this post to make the running site pick up values written straight into
        ' bvc_WebAppSetting.
        Dim admin As Browser = AdminTests.SignIn("admin@store.example", "password")
        admin.Get("BVAdmin/Configuration_appsettings.aspx")
        admin.Post("ImageButton1")
    End Sub

    Private Shared Function Value(ByVal sql As String, ByVal ParamArray args() As Object) As String
        ' Returns Nothing both when there is no row and when the column is NULL, so Assert.Null
        ' covers both cases. Numbers are formatted in the invariant culture, so a decimal column
        ' reads as "6.5000" whatever the machine's locale.
        Dim v As Object = Db.Scalar(sql, args)
        Return If(v Is Nothing OrElse IsDBNull(v), Nothing, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Shared Sub NewProduct(ByVal id As String, ByVal price As Decimal, ByVal stock As Integer)
        ' Each product is active, marked available and given the stock passed in. The cart test
        ' relies on that stock being drawn down as lines are added.
        Products.CreateNewProduct(New Catalog.Product With {.ID = id, .ProductName = "Ck " & id, .SitePrice = price, .ShippingWeight = 1D,
            .Status = Catalog.ProductStatus.Active, .InventoryStatus = Catalog.ProductInventoryStatus.Available, .InventoryAvailableQty = stock})
    End Sub

    Private Shared Function NewShopper(ByVal userName As String) As Membership.UserAccount
        ' Every shopper has the name Ada Lovelace and the shared Password constant.
        Return MembershipServices.CreateUser(userName, Password, userName, "Ada", "Lovelace")
    End Function

    ''' <summary>
    ''' A browser signed in as the user through the store's login page.
    ''' </summary>
    Private Shared Function SignIn(ByVal userName As String) As Browser
        Dim b As New Browser
        ' Post acts on the page last fetched, so the login page is loaded first to give it the
        ' form to submit.
        b.Get("login.aspx")
        b.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", userName, "LoginControl1$inPassword", Password)
        Return b
    End Function

    Private Shared Sub AddToCart(ByVal b As Browser, ByVal productID As String, ByVal qty As Integer)
        ' The product page is loaded so that its add button's form, with the quantity field, is
        ' the one posted.
        b.Get("productinfo.aspx?ProductID=" & productID)
        b.Post("btnAddButton", "inQty", qty.ToString)
    End Sub

    Private Shared Function CartOf(ByVal userName As String) As String
        ' The user's newest order is taken as their cart. After an order is placed, the next cart
        ' gets a higher ID, which the confirm test checks.
        Return Value("SELECT MAX(o.ID) FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName = @p0", userName)
    End Function

    ''' <summary>
    ''' The address step's fields for a shipping address in Springfield, Illinois.
    ''' </summary>
    Private Shared Function ShipTo() As String()
        ' The state list posts the region's database ID, not its abbreviation, so the ID is looked
        ' up here.
        Dim illinois As String = Value("SELECT ID FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'")
        Return New String() {"FirstAddressControl$lstCountry", "en-US", "FirstAddressControl$firstNameField", "Ada", "FirstAddressControl$lastNameField", "Lovelace",
            "FirstAddressControl$address1Field", "12 Elm St", "FirstAddressControl$cityField", "Springfield", "FirstAddressControl$lstState", illinois,
            "FirstAddressControl$postalCodeField", "62701"}
    End Function

    ''' <summary>
    ''' A new shopper, signed in, with the product in the cart and the address given: at the
    ''' shipping and payment step.
    ''' </summary>
    Private Shared Function AtShippingStep(ByVal userName As String, ByVal productID As String, ByVal qty As Integer) As Browser
        ' The shopper signs in before adding to the cart, so the cart belongs to them and the
        ' checkout button leads straight to the address form. The assert at the end stops any test
        ' that did not reach the shipping step.
        NewShopper(userName)
        Dim b As Browser = SignIn(userName)
        AddToCart(b, productID, qty)
        b.Post("btnCheckout")
        b.Post("ContinueButton", ShipTo())
        Assert.EndsWith("Checkout_Shipping.aspx", b.Url)
        Return b
    End Function

    ''' <summary>
    ''' Posts the shipping and payment step with a Visa card.
    ''' </summary>
    Private Shared Function PayByVisa(ByVal b As Browser, ByVal number As String, ByVal month As Integer, ByVal year As Integer) As String
        ' Returns the HTML of the page that comes back, so callers can look for the card error it
        ' shows.
        Return b.Post("btnContinue", "lstCardType", "1", "inCCCardNumber", number, "ExpMonthField", month.ToString, "ExpYearField", year.ToString,
                      "inCVV", "123", "inCCNameOnCard", "Ada Lovelace")
    End Function

    ''' <summary>
    ''' Posts a form to a URL as a server would (PayPal's notice, the stand-in's arming call).
    ''' </summary>
    Private Shared Function PostForm(ByVal url As String, ByVal body As String) As String
        ' A bare WebClient is used instead of Browser: it sends no cookies or page form, only the
        ' urlencoded body given.
        Using c As New Net.WebClient
            c.Headers(Net.HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
            Return c.UploadString(New Uri(New Uri(Browser.Root), url), body)
        End Using
    End Function

    ''' <summary>
    ''' The text of the newest mail to the address sent since the time, or Nothing.
    ''' </summary>
    Private Shared Function MailTo(ByVal address As String, ByVal since As DateTime) As String
        ' Files are read newest first, and the loop stops at the first file written more than two
        ' seconds before since. For example, with since at 10:00:05, a file written at 10:00:02
        ' ends the search, so older mail to the same address is never returned.
        For Each f As String In IO.Directory.GetFiles("/tmp/store-mail/new").OrderByDescending(Function(n) IO.File.GetLastWriteTime(n))
            If IO.File.GetLastWriteTime(f) < since.AddSeconds(-2) Then Exit For
            Dim mail As String = IO.File.ReadAllText(f)
            ' The To header line is matched as text, so the newest matching file wins.
            If mail.Contains("To: " & address) Then Return mail
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub CartTakesLinesFromTheProductPageKeepsQuantitiesWithinStockAndLeadsToCheckout()
        ' Five kites are in stock. Two kites at 12 and one tail at 3 give 24 + 3 = 27.
        NewProduct("CK-KITE", 12D, 5)
        NewProduct("CK-TAIL", 3D, 50)
        Dim b As New Browser
        AddToCart(b, "CK-KITE", 2)
        AddToCart(b, "CK-TAIL", 1)
        Assert.EndsWith("cart.aspx", b.Url)
        Assert.Contains("Subtotal: $27.00", b.Html)
        Dim kite As String = Value("SELECT ID FROM bvc_LineItem WHERE ProductID = 'CK-KITE'")
        Dim tail As String = Value("SELECT ID FROM bvc_LineItem WHERE ProductID = 'CK-TAIL'")
        ' Adding to the cart takes stock at once: 5 - 2 = 3 kites left.
        Assert.Equal("3", Value("SELECT InventoryAvailableQty FROM bvc_Product WHERE ID = 'CK-KITE'"))

        ' Asking for 9 of a product with 5 in stock caps the line at 5, the 3 left plus the 2
        ' already held. Stock drops to 0, the page gets QTYERR=1, and the subtotal is 5 × 12 + 3 =
        ' 63.
        b.Post("btnUpdateTotals", "EditQty" & kite, "9")
        Assert.EndsWith("cart.aspx?QTYERR=1", b.Url)
        Assert.Contains("more of an item than the store has available", b.Html)
        Assert.Equal("5", Value("SELECT Quantity FROM bvc_LineItem WHERE ID = @p0", kite))
        Assert.Equal("0", Value("SELECT InventoryAvailableQty FROM bvc_Product WHERE ID = 'CK-KITE'"))
        Assert.Contains("Subtotal: $63.00", b.Html)
        ' Lowering the line back to 2 returns 3 kites to stock.
        b.Post("btnUpdateTotals", "EditQty" & kite, "2")
        Assert.Equal("3", Value("SELECT InventoryAvailableQty FROM bvc_Product WHERE ID = 'CK-KITE'"))

        ' Deleting the tail line removes its row and leaves 2 × 12 = 24.
        b.Post("DeleteButton" & tail)
        Assert.Null(Value("SELECT ID FROM bvc_LineItem WHERE ID = @p0", tail))
        Assert.Contains("Subtotal: $24.00", b.Html)
        ' From here redirects are not followed, so each checkout post is judged by its first
        ' response.
        b.FollowRedirects = False
        ' A non-numeric quantity keeps the shopper on the cart. A valid one sends them to the
        ' login step with the cart's ID in CID.
        b.Post("btnCheckout", "EditQty" & kite, "two")
        Assert.EndsWith("cart.aspx", b.Url)
        b.Post("btnCheckout", "EditQty" & kite, "2")
        Assert.Contains("Checkout_Login.aspx?CID=", b.Url)
    End Sub

    <Fact>
    Public Sub CheckoutLoginSignsInACustomerOrRegistersANewOneForTheAddressStep()
        NewProduct("CK-KITE", 12D, 50)
        NewShopper("ck-returning@store.example")
        Dim b As New Browser
        AddToCart(b, "CK-KITE", 1)
        ' An anonymous cart's checkout goes to the login step first.
        b.Post("btnCheckout")
        Assert.Contains("Checkout_Login.aspx", b.Url)
        Assert.Contains("Login Failed", b.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "ck-returning@store.example", "LoginControl1$inPassword", "wrong"))
        ' Signing in at checkout gives the anonymous cart to the shopper, so CartOf finds it with
        ' the one kite on it.
        b.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "ck-returning@store.example", "LoginControl1$inPassword", Password)
        Assert.EndsWith("Checkout_Address.aspx", b.Url)
        Assert.Equal("1", Value("SELECT Quantity FROM bvc_LineItem WHERE OrderID = @p0", CartOf("ck-returning@store.example")))

        Dim n As New Browser
        AddToCart(n, "CK-KITE", 1)
        n.Post("btnCheckout")
        ' Registering at checkout creates the account with the names given and likewise takes over
        ' the cart. The address form then comes filled with the new first name.
        n.Post("NewUserControl1$btnDoLogin", "NewUserControl1$inUsername", "ck-new@store.example", "NewUserControl1$inPassword", Password,
               "NewUserControl1$inPassword2", Password, "NewUserControl1$inFirstName", "Nia", "NewUserControl1$inLastName", "Newton")
        Assert.EndsWith("Checkout_Address.aspx", n.Url)
        Assert.Equal("Nia Newton", Value("SELECT CONCAT(FirstName, ' ', LastName) FROM bvc_User WHERE UserName = 'ck-new@store.example'"))
        Assert.NotNull(CartOf("ck-new@store.example"))
        Assert.Contains("value=""Nia""", n.Html)
    End Sub

    <Fact>
    Public Sub AddressStepNamesTheMissingFieldsAndStoresTheShippingAddressAsBillingToo()
        ' Phone is hidden on both address forms yet marked required. ShipTo posts no phone and
        ' still reaches the shipping step below.
        UseSettings("ShipAddressShowPhone", "0", "ShipAddressRequirePhone", "1", "BillAddressShowPhone", "0", "BillAddressRequirePhone", "1")
        NewProduct("CK-KITE", 12D, 50)
        NewShopper("ck-address@store.example")
        Dim b As Browser = SignIn("ck-address@store.example")
        AddToCart(b, "CK-KITE", 1)
        b.Get("Checkout_Address.aspx")
        ' Only the fields posted blank draw messages. The last name is not posted, keeps whatever
        ' the form already holds, and gets no message.
        b.Post("ContinueButton", "FirstAddressControl$firstNameField", "", "FirstAddressControl$address1Field", "", "FirstAddressControl$cityField", "", "FirstAddressControl$postalCodeField", "")
        Assert.EndsWith("Checkout_Address.aspx", b.Url)
        For Each message As String In New String() {"Please enter a first name", "Please enter an address", "Please enter a city", "Please enter a postal code"}
            Assert.Contains(message, b.Html)
        Next
        Assert.DoesNotContain("Please enter a last name", b.Html)

        b.Post("ContinueButton", ShipTo())
        Assert.EndsWith("Checkout_Shipping.aspx", b.Url)
        Dim order As String = CartOf("ck-address@store.example")
        ' One expected string is checked against both the ship and bill columns, because the
        ' shipping address is stored as billing too. The state is stored by name as well as by
        ' region ID.
        Dim expected As String = "Ada Lovelace|12 Elm St|Springfield|Illinois|62701|en-US"
        Assert.Equal(expected, Value("SELECT CONCAT_WS('|', CONCAT(ShipFirstName, ' ', ShipLastName), ShipStreetLine1, ShipCity, ShipStateName, ShipPostalCode, ShipCountryCode) FROM bvc_Order WHERE ID = @p0", order))
        Assert.Equal(expected, Value("SELECT CONCAT_WS('|', CONCAT(BillFirstName, ' ', BillLastName), BillStreetLine1, BillCity, BillStateName, BillPostalCode, BillCountryCode) FROM bvc_Order WHERE ID = @p0", order))
        Assert.Equal(Value("SELECT ID FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'"), Value("SELECT ShipStateCode FROM bvc_Order WHERE ID = @p0", order))
    End Sub

    <Fact>
    Public Sub ShippingAndPaymentStepTakesMethodCouponCertificateAndAGoodCardOnly()
        ' With no handling fee the totals reduce to items, coupon, shipping and certificate. Two
        ' kites at 20 make 40; the coupon takes off 5, giving 35; the 10 certificate leaves 25
        ' before a shipping method is chosen.
        UseSettings("GiftCertificatesAllowed", "1", "HandlingFee", "0")
        NewProduct("CK-KITE", 20D, 50)
        ' A fixed-price method at 6.50, listed on the step as "$6.50 - Ck Ground".
        Dim method As New Shipping.ShipMethod With {.Name = "Ck Ground", .Type = Shipping.ShippingMethodType2.FixedPrice, .Adjustment = 6.5D, .AdjustmentType = Shipping.ShippingMethodAdjustmentType.Fixed}
        method.Save()
        ' Coupon CKSAVE5 takes 5 off, runs from a day ago to a day ahead and allows one use per
        ' customer.
        Db.Execute("INSERT INTO bvc_Discount (ApplyTo, AmountType, Amount, StartDate, EndDate, RequiresCoupon, CouponCode, MaxUsesPerCustomer) VALUES (1, 1, 5, NOW() - INTERVAL 1 DAY, NOW() + INTERVAL 1 DAY, 1, 'CKSAVE5', 1)")
        ' A certificate worth 10 with nothing used, which the shopper applies below.
        Db.Execute("INSERT INTO bvc_GiftCertificate (CertificateID, Amount, AmountUsed) VALUES ('ck-gift-10', 10, 0)")
        Dim b As Browser = AtShippingStep("ck-payer@store.example", "CK-KITE", 2)
        Dim order As String = CartOf("ck-payer@store.example")
        Assert.Contains("$6.50 - Ck Ground", b.Html)

        ' A wrong code adds no coupon row and leaves the total at 40.
        b.Post("PromotionalCode1$btnApply", "PromotionalCode1$inCouponCode", "ck-wrong")
        Assert.Null(Value("SELECT CouponCode FROM bvc_OrderCoupon WHERE OrderID = @p0", order))
        Assert.Contains("Total Before Certificates: $40.00", b.Html)
        ' The code is typed in lower case but accepted and shown in upper case. The certificate is
        ' likewise typed in upper case and matched to its stored lower-case ID.
        b.Post("PromotionalCode1$btnApply", "PromotionalCode1$inCouponCode", "cksave5")
        Assert.Contains("CKSAVE5<br>", b.Html)
        Assert.Contains("Total Before Certificates: $35.00", b.Html)
        b.Post("btnAddCertificate", "GiftCertificateField", "CK-GIFT-10")
        Assert.Contains("Gift Certificate ck-gift-10 $10.00", b.Html)
        Assert.Contains("Amount Remaining after Gift Certificate(s): $25.00", b.Html)

        ' The value of the shipping radio button is read from the input next to its label. It is
        ' posted with no button, which selects the method.
        Dim shipIndex As String = Regex.Match(b.Html, "value=""(\d+)""[^>]*/>\s*<label[^>]*>\$6\.50 - Ck Ground").Groups(1).Value
        b.Post(Nothing, "ShipMethodsList", shipIndex)
        ' Three cards are rejected: one differing from the good number only in its last digit, one
        ' that expired last month, and one whose number is of another card type. None of them
        ' leaves a card payment row.
        Assert.Contains("The card number is not valid", PayByVisa(b, "4111111111111112", 12, Now.Year + 1))
        Assert.Contains("The card expiration date you have selected is invalid", PayByVisa(b, "4111111111111111", Now.Month - 1, Now.Year))
        Assert.Contains("does not match the card type", PayByVisa(b, "5555555555554444", 12, Now.Year + 1))
        Assert.Null(Value("SELECT ID FROM bvc_OrderPayment WHERE OrderID = @p0 AND PaymentMethod = 1", order))
        b.FollowRedirects = False
        ' The number is posted with spaces, and the stored number has none.
        PayByVisa(b, "4111 1111 1111 1111", 12, Now.Year + 2)
        Assert.EndsWith("checkout_confirm.aspx", b.Url)
        ' Shipping is 6.50, the discount is 5, and the grand total is 40 - 5 + 6.50 = 41.50. In ID
        ' order, the payments are the certificate's 10 and then 31.50 on the card, the remainder.
        Assert.Equal("Ck Ground 6.5000 5.0000 41.5000", Value("SELECT CONCAT_WS(' ', ShippingMethodName, ShippingTotal, OrderDiscountsTotal, GrandTotal) FROM bvc_Order WHERE ID = @p0", order))
        Assert.Equal("2 10.0000 ck-gift-10,1 31.5000 4111111111111111 12 Ada Lovelace", Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', PaymentMethod, Amount, " & _
            "IF(PaymentMethod = 2, GiftCertificateNumber, CONCAT_WS(' ', CreditCardNumber, CreditCardExpMonth, CreditCardHolder))) ORDER BY ID) FROM bvc_OrderPayment WHERE OrderID = @p0", order))
    End Sub

    <Fact>
    Public Sub StoreLoginShowsTheStatusAndForgotPasswordMailsANewPasswordThatSignsIn()
        ' A From value that is not an e-mail address makes the send fail, and the page reports it.
        ' The setting is then changed to a valid address.
        UseSettings("ForgotPasswordMailFrom", "help desk")
        NewShopper("ck-forgetful@store.example")
        Dim failing As New Browser
        failing.Get("forgotpassword1.aspx")
        Assert.Contains("Error while sending mail!", failing.Post("btnSend", "inUsername", "ck-forgetful@store.example"))
        UseSettings("ForgotPasswordMailFrom", "help@store.example")
        ' With redirects off, a good login leaves Url on the redirect to the orders page.
        Dim b As New Browser With {.FollowRedirects = False}
        b.Get("login.aspx")
        Assert.Contains("Login Failed", b.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "ck-forgetful@store.example", "LoginControl1$inPassword", "wrong"))
        b.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "ck-forgetful@store.example", "LoginControl1$inPassword", Password)
        Assert.EndsWith("myaccount_Orders.aspx", b.Url)
        ' The header shows Logout to the signed-in browser and Login to a fresh one.
        Assert.Contains(">Logout</a>", b.Get("default.aspx"))
        Assert.Contains(">Login</a>", New Browser().Get("default.aspx"))

        Dim f As New Browser
        ' Taken before the request, so MailTo only considers mail written after it.
        Dim since As DateTime = DateTime.Now
        f.Get("forgotpassword1.aspx")
        ' An unknown user name is named in the error. A known one gets a new password by e-mail.
        Assert.Contains("No user account was found for ck-nobody@store.example", f.Post("btnSend", "inUsername", "ck-nobody@store.example"))
        Assert.Contains("Your new password has been sent by email", f.Post("btnSend", "inUsername", "ck-forgetful@store.example"))
        Dim mail As String = MailTo("ck-forgetful@store.example", since)
        Assert.NotNull(mail)
        Assert.Contains("From: help@store.example", mail)
        ' The new password is read from the mail body. It has 10 characters and signs in on the
        ' login page.
        Dim newPassword As String = Regex.Match(mail, "Password: (\S+)").Groups(1).Value
        Assert.Equal(10, newPassword.Length)
        f.Get("login.aspx")
        f.FollowRedirects = False
        f.Post("LoginControl1$btnDoLogin", "LoginControl1$inUsername", "ck-forgetful@store.example", "LoginControl1$inPassword", newPassword)
        Assert.EndsWith("myaccount_Orders.aspx", f.Url)
    End Sub

    <Fact>
    Public Sub WishListAndOrderDetailsShowTheCustomersOwnOnly()
        NewProduct("CK-KITE", 12D, 50)
        Dim u As Membership.UserAccount = NewShopper("ck-owner@store.example")
        Dim other As Membership.UserAccount = NewShopper("ck-other@store.example")
        ' The wish list is filled directly, then shown and emptied through the page.
        MembershipServices.WishListAdd(u, "CK-KITE")
        Dim b As Browser = SignIn("ck-owner@store.example")
        Assert.Contains("Ck CK-KITE", b.Get("myaccount_WishList.aspx"))
        ' The delete button's name carries a generated row prefix, so it is read from the page.
        b.Post(Regex.Match(b.Html, "name=""([^""]*DeleteButton)""").Groups(1).Value)
        Assert.DoesNotContain("Ck CK-KITE", b.Html)
        Assert.Null(Value("SELECT ID FROM bvc_WishList WHERE UserID = @p0", u.ID))

        ' Orders are inserted straight into the database. CK-1001 belongs to the viewer and has a
        ' line and totals; CK-1002 belongs to the other shopper.
        Dim mine As Integer = Db.Insert("INSERT INTO bvc_Order (OrderNumber, UserID, UserName, IsPlaced, OrderDate, LastUpdated, Status, PaymentStatus, BillFirstName, BillLastName, ShippingTotal, GrandTotal) " & _
            "VALUES ('CK-1001', @p0, @p1, 1, NOW(), NOW(), 2, 0, 'Ada', 'Lovelace', 4, 28)", u.ID, u.UserName)
        Db.Execute("INSERT INTO bvc_LineItem (OrderID, ProductID, Quantity, BasePrice, SitePrice, DisplayName, LineTotal, NonShipping) VALUES (@p0, 'CK-KITE', 2, 12, 12, 'Ck Kite', 24, 1)", mine)
        Dim theirs As Integer = Db.Insert("INSERT INTO bvc_Order (OrderNumber, UserID, UserName, IsPlaced, OrderDate, LastUpdated) VALUES ('CK-1002', @p0, @p1, 1, NOW(), NOW())", other.ID, other.UserName)
        Dim html As String = b.Get("details.aspx?id=" & mine)
        Assert.Contains("Order Number CK-1001", html)
        Assert.Contains("Ck Kite", html)
        Assert.Contains("$28.00", html)
        ' Another's order is refused; the viewer's own load then replaces the page's "not authorized"
        ' message with its general one.
        Assert.Contains("There was an error while loading this order.", b.Get("details.aspx?id=" & theirs))
        ' The other shopper's order number never appears on the refused page.
        Assert.DoesNotContain("CK-1002", b.Html)
    End Sub

    <Fact>
    Public Sub UpsTrackingAndTheReturnFormReachTheirServices()
        ' UPS credentials are set for the tracking page. The return form is switched on and its
        ' mail goes to ck-returns.
        UseSettings("ShippingUpsUsername", "ckups", "ShippingUpsPassword", "ckpass", "ShippingUpsLicense", "CKLICENCE", "ReturnFormAllowed", "1", "ReturnFormEmail", "ck-returns@store.example")
        Dim b As New Browser
        Dim html As String = b.Get("Track.aspx?Type=2&Number=1Z12345E0205271688")
        ' The tracking number shows in its label, and the service and shipment ID come from the
        ' tracking reply.
        Assert.Contains("1Z12345E0205271688", Regex.Match(html, "id=""lblUPSTrackingNumber""[^>]*>[^<]*").Value)
        Assert.Contains("Status: ", html)
        Assert.Contains("Service: 2ND DAY AIR<br>Shipment ID Number: 1Z12345E0205271688", html)

        Dim since As DateTime = DateTime.Now
        b.Get("ReturnForm.aspx")
        Dim fields() As String = {"OrderNumberField", "CK-2001", "ShipToNameField", "Ada Lovelace", "ShipToPostalCodeField", "62701", "NameField", "Ada Lovelace",
            "EmailField", "ck-ada@example.com", "PhoneNumberField", "555-0100", "ItemNumberField", "CK-KITE", "lstReason", "Wrong item shipped"}
        ' With the agreement box unchecked the form is refused. With it checked, an emptied order
        ' number and a malformed e-mail each draw their own error before the good post sends mail.
        Assert.Contains("You must read and acknowledge the return policy", b.Post("btnSubmit", fields))
        Dim agreed() As String = fields.Concat(New String() {"chkAgreeToTerms", "on"}).ToArray
        ' Each variant replaces one value in the pair list, so only that field changes.
        Assert.Contains("Please enter the order number", b.Post("btnSubmit", agreed.Select(Function(v) If(v = "CK-2001", "", v)).ToArray))
        Assert.Contains("could not be sent", b.Post("btnSubmit", agreed.Select(Function(v) If(v = "ck-ada@example.com", "ck ada", v)).ToArray))
        b.Post("btnSubmit", agreed)
        Assert.Contains("Your return request has been sent", b.Html)
        Dim mail As String = MailTo("ck-returns@store.example", since)
        Assert.NotNull(mail)
        Assert.Contains("From: ck-ada@example.com", mail)
        Assert.Contains("Order Number: CK-2001", mail)
        Assert.Contains("Reason for Return: Wrong item shipped", mail)
    End Sub

    <Fact>
    Public Sub GiftCertificateGoesInTheCartAndAnAffiliateSignsUpAndIsCreditedWithAVisit()
        ' Certificate amounts are limited to 5 through 500, so 4.99 is under the minimum.
        UseSettings("GiftCertificatesAllowed", "1", "GiftCertificatesMinimum", "5", "GiftCertificatesMaximum", "500", "AffiliateSignupAllowed", "1")
        NewShopper("ck-giver@store.example")
        Dim b As Browser = SignIn("ck-giver@store.example")
        b.Get("GiftCertificate.aspx")
        Assert.Contains("The minimum amount is $5.00", b.Post("btnAddToCart", "AmountField", "4.99"))
        b.Post("btnAddToCart", "AmountField", "25")
        Assert.EndsWith("cart.aspx", b.Url)
        Assert.Contains("Gift Certificate", b.Html)
        Assert.Contains("Subtotal: $25.00", b.Html)
        ' The certificate line uses product ID GIFTCERTIFICATE at quantity 1 and the chosen price,
        ' with both NonShipping and TaxExempt set to 1.
        Assert.Equal("1 25.0000 1 1", Value("SELECT CONCAT_WS(' ', Quantity, BasePrice, NonShipping, TaxExempt) FROM bvc_LineItem WHERE ProductID = 'GIFTCERTIFICATE' AND OrderID = @p0", CartOf("ck-giver@store.example")))

        Dim a As New Browser
        a.Get("Affiliate_Signup.aspx")
        Dim illinois As String = Value("SELECT ID FROM bvc_Region WHERE CountryCode = 'en-US' AND Abbreviation = 'IL'")
        ' The state is posted as its region ID, as in ShipTo.
        Dim fields() As String = {"DisplayNameField", "Ck Kite Blog", "WebSiteURLField", "http://kites.example", "AddressControl1$firstNameField", "Kit",
            "AddressControl1$lastNameField", "Flyer", "AddressControl1$address1Field", "3 Hill Rd", "AddressControl1$cityField", "Peoria",
            "AddressControl1$lstState", illinois, "AddressControl1$postalCodeField", "61602", "AddressControl1$PhoneNumberField", "309-555-0100"}
        ' The same fields are posted twice: refused without chkAgree, saved with it.
        Assert.Contains("You must agree to the Terms and Conditions", a.Post("btnSave", fields))
        a.Post("btnSave", fields.Concat(New String() {"chkAgree", "on"}).ToArray)
        ' The new affiliate's ID is read from the confirmation text, and the referral link shown
        ' uses it.
        Dim id As String = Regex.Match(a.Html, "Your Affiliate ID is: (\d+)").Groups(1).Value
        Assert.Equal("Ck Kite Blog Peoria", Value("SELECT CONCAT_WS(' ', DisplayName, City) FROM bvc_Affiliate WHERE ID = @p0", id))
        Assert.Contains("default.aspx?affid=" & id, a.Html)
        ' A fresh visitor arriving with affid records exactly one referral row.
        Call New Browser().Get("default.aspx?affid=" & id)
        Assert.Equal("1", Value("SELECT COUNT(*) FROM bvc_AffiliateReferral WHERE AffiliateID = @p0", id))
    End Sub

    <Fact>
    Public Sub PayPalNoticeMarksTheOrderPaidOnlyWhenPayPalVerifiesIt()
        ' The account matches the receiver_email in the notice, where %40 is the encoded @.
        UseSettings("PayPalUsername", "ck-pay@store.example")
        Dim order As Integer = Db.Insert("INSERT INTO bvc_Order (OrderNumber, IsPlaced, OrderDate, LastUpdated, Status, PaymentStatus) VALUES ('CK-PP', 1, NOW(), NOW(), 2, 0)")
        Db.Execute("INSERT INTO bvc_LineItem (OrderID, ProductID, Quantity, BasePrice, SitePrice, LineTotal) VALUES (@p0, 'CK-KITE', 1, 30, 30, 30)", order)
        ' The ticks make the transaction ID unique to each run.
        Dim txn As String = "CK-TXN-" & DateTime.Now.Ticks
        Dim notice As String = "txn_id=" & txn & "&invoice=" & order & "&receiver_email=ck-pay%40store.example&payment_status=Completed&settle_amount=30.00"
        ' The first notice arrives before anything confirms the transaction, and the order stays
        ' unpaid with no payment row.
        PostForm("paypal.aspx", notice)
        Assert.Equal("0", Value("SELECT PaymentStatus FROM bvc_Order WHERE ID = @p0", order))
        Assert.Null(Value("SELECT ID FROM bvc_OrderPayment WHERE OrderID = @p0", order))

        ' The local service on port 8081 is given this transaction ID and answers ARMED. The same
        ' notice posted again then marks the order paid (status 20) with one payment of 30 that
        ' carries the transaction ID and the note.
        Assert.Contains("ARMED " & txn, PostForm("http://127.0.0.1:8081/PayPalIpnArm", "txn_id=" & txn))
        PostForm("paypal.aspx", notice)
        Assert.Equal("20", Value("SELECT PaymentStatus FROM bvc_Order WHERE ID = @p0", order))
        Assert.Equal("12 30.0000 " & txn & " Automated PayPal Response", Value("SELECT CONCAT_WS(' ', PaymentMethod, Amount, TransactionReferenceNumber, Note) FROM bvc_OrderPayment WHERE OrderID = @p0", order))
    End Sub

    ''' <summary>
    ''' A new shopper at the confirm step, having paid by Visa for two kites.
    ''' </summary>
    Private Shared Function AtConfirmStep(ByVal userName As String) As Browser
        ' Kites at 12 with stock of 50, so two on the cart never hit the limit.
        NewProduct("CK-KITE", 12D, 50)
        Dim b As Browser = AtShippingStep(userName, "CK-KITE", 2)
        ' Pays with a card expiring next year, which the confirm step accepts.
        PayByVisa(b, "4111111111111111", 12, Now.Year + 1)
        Assert.EndsWith("checkout_confirm.aspx", b.Url)
        Return b
    End Function

    <Fact>
    Public Sub ConfirmPlacesTheOrderWithItsNumberMailsStaffAndTheOrderManagerShowsIt()
        ' The merchant copy goes to ck-staff, and [[ordernumber]] in the subject template is
        ' replaced by the number. The card payment instructions are shown on the confirm page.
        UseSettings("EmailMerchantFlag", "1", "EmailMerchantAddress", "ck-staff@store.example", "PaymentInstructionsCreditCard", "Ck cards are charged on shipping.", "AdminOrderReceiptSubject", "Ck order [[ordernumber]]")
        Dim b As Browser = AtConfirmStep("ck-buyer@store.example")
        Dim order As String = CartOf("ck-buyer@store.example")
        Assert.Contains("Ck CK-KITE", b.Html)
        Assert.Contains("Ck cards are charged on shipping.", b.Html)
        Dim since As DateTime = DateTime.Now
        b.Post("btnPlaceOrder")
        ' Placing the order redirects to its details page. The cart order itself becomes the
        ' placed order, and its number equals the LastOrderNumber counter.
        Assert.EndsWith("details.aspx?id=" & order, b.Url)
        Dim number As String = Value("SELECT OrderNumber FROM bvc_Order WHERE ID = @p0", order)
        Assert.Equal(Value("SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'LastOrderNumber'"), number)
        Assert.Contains("Order Number " & number, b.Html)
        ' The order is placed, has a date, and has the statuses the store gives a new order.
        Assert.Equal("1 1 0 1", Value("SELECT CONCAT_WS(' ', IsPlaced, Status, PaymentStatus, ShippingStatus) FROM bvc_Order WHERE ID = @p0 AND OrderDate IS NOT NULL", order))
        ' Adding another kite starts a new cart with a different order ID.
        AddToCart(b, "CK-KITE", 1)
        Assert.NotEqual(order, CartOf("ck-buyer@store.example"))
        Dim mail As String = MailTo("ck-staff@store.example", since)
        Assert.NotNull(mail)
        Assert.Contains("Subject: Ck order " & number, mail)
        ' The admin order list shows the new number as a link.
        Assert.Contains(">" & number & "</a>", AdminTests.SignIn("admin@store.example", "password").Get("BVAdmin/Orders_Default.aspx?mode=0&range=0"))
    End Sub

    <Fact>
    Public Sub PlaceOrderPostedAgainPlacesNothingAndThePlacedOrderShowsTheEmptyMiniCart()
        UseSettings("ShowMiniCartTotals", "1")
        Dim b As Browser = AtConfirmStep("ck-twice@store.example")
        Dim confirmHtml As String = b.Html, confirmUrl As String = b.Url
        Dim order As String = CartOf("ck-twice@store.example")
        ' The mini cart shows a count of 2 before placing, and 0 with $0.00 on the placed order's
        ' page.
        Assert.Matches(">2 \w+</span>", confirmHtml)
        b.Post("btnPlaceOrder")
        Assert.EndsWith("details.aspx?id=" & order, b.Url)
        Assert.Matches(">0 \w+</span>\s*<span[^>]*>\$0\.00<", b.Html)
        Dim counter As String = Value("SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'LastOrderNumber'")
        ' A refresh of the placed page's post, or a second click, sends the confirm form again.
        b.Html = confirmHtml : b.Url = confirmUrl
        ' The replay is sent to the cart. It does not advance the counter and does not place a
        ' second order.
        b.Post("btnPlaceOrder")
        Assert.EndsWith("cart.aspx", b.Url)
        Assert.Equal(counter, Value("SELECT SettingValue FROM bvc_WebAppSetting WHERE SettingName = 'LastOrderNumber'"))
        Assert.Equal("1", Value("SELECT COUNT(*) FROM bvc_Order o JOIN bvc_User u ON u.ID = o.UserID WHERE u.UserName = 'ck-twice@store.example' AND o.IsPlaced = 1"))
    End Sub

    <Fact>
    Public Sub ChargeAtCheckoutShowsTheDeclineAndLeavesTheOrderUnplaced()
        UseSettings("ChargeAtCheckout", "1")
        Dim b As Browser = AtConfirmStep("ck-declined@store.example")
        b.Post("btnPlaceOrder")
        Assert.Contains("Your order could not be placed: Declined", b.Html)
        ' The declined order keeps IsPlaced 0, and CONCAT yields "0 " because the order has an
        ' empty number.
        Assert.Equal("0 ", Value("SELECT CONCAT(IsPlaced, ' ', OrderNumber) FROM bvc_Order WHERE ID = @p0", CartOf("ck-declined@store.example")))
    End Sub

    <Fact>
    Public Sub AccountListsTheShoppersPlacedOrdersNewestFirstAndLogoutSignsOut()
        Dim u As Membership.UserAccount = NewShopper("ck-account@store.example")
        Dim other As Membership.UserAccount = NewShopper("ck-stranger@store.example")
        ' One insert serves all three orders, and the day offset sets their dates: CK-3001 two
        ' days back, CK-3002 one day back, and CK-3003 today for the other shopper.
        Dim sql As String = "INSERT INTO bvc_Order (OrderNumber, UserID, UserName, IsPlaced, OrderDate, LastUpdated, GrandTotal) VALUES (@p0, @p1, 'x', 1, NOW() - INTERVAL @p2 DAY, NOW(), 9)"
        Dim older As Integer = Db.Insert(sql, "CK-3001", u.ID, 2)
        Dim newer As Integer = Db.Insert(sql, "CK-3002", u.ID, 1)
        Db.Insert(sql, "CK-3003", other.ID, 0)
        Dim v As New Browser With {.FollowRedirects = False}
        v.Get("myaccount_Orders.aspx")
        ' An anonymous visit to the orders page is sent to login.
        Assert.EndsWith("login.aspx", v.Url)
        Dim b As Browser = SignIn("ck-account@store.example")
        Assert.EndsWith("myaccount_Orders.aspx", b.Url)
        ' Whitespace is collapsed so the pattern can span the list, and CK-3002, the newer order,
        ' must come before CK-3001.
        Assert.Matches("details.aspx\?id=" & newer & """>CK-3002</a>.*details.aspx\?id=" & older & """>CK-3001</a>", Regex.Replace(b.Html, "\s+", " "))
        Assert.DoesNotContain("CK-3003", b.Html)
        b.FollowRedirects = False
        ' After logout the header offers Login again.
        b.Get("Logout.aspx")
        Assert.Contains(">Login</a>", b.Get("default.aspx"))
    End Sub

    <Fact>
    Public Sub DownloadFilesGivesAPaidOrdersFileByItsKey()
        NewProduct("CK-EBOOK", 5D, 50)
        Files.AddNewFileDownload("CK-EBOOK", 0, 0, "kites.txt", "Ck Kite Book")
        ' The download's content is written under the site's files folder, named with the product
        ' ID prefix and a .config suffix. The finally block deletes it even when an assert fails.
        Dim path As String = IO.Path.Combine(TestSite.SrcPath, "files", "CK-EBOOK_kites.txt.config")
        IO.File.WriteAllText(path, "all about kites")
        Try
            ' The order is paid (status 20, as in the PayPal test) and carries the key that
            ' CreateDownloadKey ties to the product file.
            Db.Insert("INSERT INTO bvc_Order (OrderNumber, IsPlaced, OrderDate, LastUpdated, PaymentStatus, DownloadKey) VALUES ('CK-4001', 1, NOW(), NOW(), 20, 'ck-key-1')")
            Files.CreateDownloadKey("ck-key-1", Value("SELECT ID FROM bvc_ProductFile WHERE ProductID = 'CK-EBOOK'"))
            Dim b As New Browser
            ' An unknown key lists no files. The right key lists the file's display name.
            Assert.Contains("No files were found for this download key.", b.Get("downloadFiles.aspx?key=ck-key-2"))
            Assert.Contains("Ck Kite Book", b.Get("downloadFiles.aspx?key=ck-key-1"))
            ' Posting the grid's download button returns the file's content and counts one
            ' download.
            Assert.Equal("all about kites", b.Post(Regex.Match(b.Html, "name=""(dgFiles[^""]*)""").Groups(1).Value))
            Assert.Equal("1", Value("SELECT DownloadCount FROM bvc_ProductFileDownload WHERE DownloadKey = 'ck-key-1'"))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ContactShowsTheStoresContactDetailsAndTheAffiliateIntroLeadsToSignUp()
        UseSettings("ContactEmail", "ck-help@store.example", "AffiliateSignupAllowed", "1")
        Assert.Contains(">ck-help@store.example</a>", New Browser().Get("contact.aspx"))
        Dim b As New Browser
        b.Get("Affiliate_Signup.aspx")
        ' Cancelling sign-up leads to the intro page, which shows the stored policy text and links
        ' back to sign-up.
        b.Post("btnCancel")
        Assert.EndsWith("Affiliate_Intro.aspx", b.Url)
        Assert.Contains(Value("SELECT Description FROM bvc_Policy WHERE PolicyType = 5"), b.Html)
        Assert.Contains("href=""Affiliate_Signup.aspx""", b.Html)
    End Sub

    <Fact>
    Public Sub GiftCertificatesOfDifferentAmountsStayOnSeparateLines()
        UseSettings("GiftCertificatesAllowed", "1")
        NewShopper("ck-gifts@store.example")
        Dim b As Browser = SignIn("ck-gifts@store.example")
        b.Get("GiftCertificate.aspx")
        b.Post("btnAddToCart", "AmountField", "25")
        b.Get("GiftCertificate.aspx")
        b.Post("btnAddToCart", "AmountField", "40.50")
        ' Certificates of 25 and 40.50 stay as two lines of quantity 1 rather than merging into
        ' one line.
        Assert.Equal("1 25.0000,1 40.5000", Value("SELECT GROUP_CONCAT(CONCAT_WS(' ', Quantity, BasePrice) ORDER BY ID) FROM bvc_LineItem WHERE OrderID = @p0", CartOf("ck-gifts@store.example")))
    End Sub

    <Fact>
    Public Sub AVisitorSentByTwoAffiliatesCreditsTheFirstUnlessTheMostRecentIsChosen()
        ' Two affiliates are inserted directly, and their IDs are compared against the order
        ' below.
        Dim first As Integer = Db.Insert("INSERT INTO bvc_Affiliate (DisplayName) VALUES ('Ck First')")
        Dim second As Integer = Db.Insert("INSERT INTO bvc_Affiliate (DisplayName) VALUES ('Ck Second')")
        NewProduct("CK-KITE", 12D, 50)
        ' For each conflict mode, a new visitor arrives through the first affiliate and then the
        ' second. Under 0 the cart credits the first, under 1 the second. ORDER BY o.ID DESC LIMIT
        ' 1 picks this round's cart.
        For Each mode As String In New String() {"0", "1"}
            UseSettings("AffiliateConflictResolution", mode)
            Dim b As New Browser
            b.Get("default.aspx?affid=" & first)
            b.Get("default.aspx?affid=" & second)
            AddToCart(b, "CK-KITE", 1)
            b.Post("btnCheckout")
            Assert.Equal(If(mode = "0", first, second).ToString, Value("SELECT o.AffiliateID FROM bvc_Order o JOIN bvc_LineItem l ON l.OrderID = o.ID WHERE l.ProductID = 'CK-KITE' ORDER BY o.ID DESC LIMIT 1"))
        Next
    End Sub

End Class
