Imports System.Collections.Generic
Imports System.Globalization
Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The store's settings. They live in table bvc_WebAppSetting (one row per name) and are read
    ''' into memory by Load() at application start. Getters read the in-memory copy (a missing name
    ''' gives "", 0, False or Date.MinValue); setters write the database and the copy.
    ''' </summary>
    Public Class WebAppSettings

        ''' <summary>
        ''' Name-to-value map that every getter reads, compared without regard to case, so "usessl"
        ''' and "UseSsl" are one entry. It is never changed in place: Load and SetString each build
        ''' a new dictionary and then swap this field, so a reader holding the old reference keeps a
        ''' whole snapshot. Until Load has run it is empty, and every getter returns its default.
        ''' </summary>
        Private Shared _Settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Serializes the writers, Load and SetString, so each copy starts from the latest
        ''' dictionary. Without it, two settings saved at once could both copy the same snapshot,
        ''' and the later swap would drop the other change. Readers never take it.
        ''' </summary>
        Private Shared ReadOnly _Lock As New Object()

        ''' <summary>
        ''' Reads every stored setting into memory, replacing what was there.
        ''' </summary>
        Public Shared Sub Load()
            ' The whole reload, database query included, runs inside the lock. A SetString issued
            ' meanwhile waits, and its value then lands on top of the freshly read dictionary.
            SyncLock _Lock
                Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each r As DataRow In Db.GetTable("SELECT SettingName, SettingValue FROM bvc_WebAppSetting").Rows
                    ' A NULL value is kept as "", so such a row reads the same as a missing one.
                    ' Two rows whose names differ only in case become one entry, and the row read
                    ' later wins.
                    d(CStr(r(0))) = If(IsDBNull(r(1)), "", CStr(r(1)))
                Next
                ' The new dictionary started empty rather than from the old one, so names that are
                ' no longer in the table disappear from memory here.
                _Settings = d
            End SyncLock
        End Sub

        ''' <summary>
        ''' The live (in-memory) value of a setting, or "" when it has none.
        ''' </summary>
        Public Shared Function GetSetting(ByVal name As String) As String
            Dim v As String = Nothing
            ' A Nothing name returns "" instead of reaching TryGetValue, which throws on a null
            ' key. The value comes back exactly as stored, spaces included; only the typed getters
            ' trim.
            If name IsNot Nothing AndAlso _Settings.TryGetValue(name, v) Then Return v
            Return ""
        End Function

        ''' <summary>
        ''' The settings as stored in the database, in columns settingName and settingValue.
        ''' </summary>
        Public Shared Function ToDataTable() As DataTable
            ' Reads the table, not memory, so it shows what the next Load would read, including
            ' rows written elsewhere that the in-memory copy has not picked up yet. IFNULL turns a
            ' NULL value into "", as Load does.
            Return Db.GetTable("SELECT SettingName AS settingName, IFNULL(SettingValue, '') AS settingValue FROM bvc_WebAppSetting ORDER BY SettingName")
        End Function

#Region " Helpers "

        ''' <summary>
        ''' Saves one setting, writing the database row first and the in-memory copy second. If
        ''' Execute throws, the copy is left as it was, so memory does not show a value the table
        ''' failed to take. Only this application's copy changes; any other copy read earlier from
        ''' the same table keeps the old value until its own Load.
        ''' </summary>
        Private Shared Sub SetString(ByVal name As String, ByVal value As String)
            ' Nothing is stored as "". That reads back as "" from GetString, False from
            ' GetBoolean, 0 from GetInteger and GetDecimal, and Date.MinValue from GetDate.
            If value Is Nothing Then value = ""
            ' Insert-or-update in one statement. When the insert hits a duplicate key, the
            ' existing row's SettingValue is changed instead of a second row being added. @p1
            ' appears twice and takes the same value both times.
            Db.Execute("INSERT INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES (@p0, @p1) ON DUPLICATE KEY UPDATE SettingValue = @p1", name, value)
            ' Copy on write, so readers never see a dictionary being changed.
            SyncLock _Lock
                ' The copy is made inside the lock from the current dictionary, with the same
                ' case-insensitive comparer, so lookups still ignore case after the swap.
                Dim d As New Dictionary(Of String, String)(_Settings, StringComparer.OrdinalIgnoreCase)
                d(name) = value
                _Settings = d
            End SyncLock
        End Sub

        ''' <summary>
        ''' Strings come back untrimmed, so a value such as " | " saved for a separator keeps its
        ''' spaces.
        ''' </summary>
        Private Shared Function GetString(ByVal name As String) As String
            Return GetSetting(name)
        End Function

        Private Shared Function GetBoolean(ByVal name As String) As Boolean
            ' The value is trimmed, then "1" or "true" in any case counts as True: " TRUE " and
            ' "1" give True, while "yes", "0", "2" and "" give False.
            Dim v As String = GetSetting(name).Trim()
            Return v = "1" OrElse String.Equals(v, "true", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Sub SetBoolean(ByVal name As String, ByVal value As Boolean)
            ' Writes "1" or "0", and GetBoolean reads both back unchanged.
            SetString(name, If(value, "1", "0"))
        End Sub

        Private Shared Function GetInteger(ByVal name As String) As Integer
            Dim v As Integer = 0
            ' Uses the invariant culture and NumberStyles.Integer. Surrounding spaces and a
            ' leading sign are accepted, so " -5 " gives -5, but "1,000", "12.5" and numbers
            ' beyond Integer's range fail. On failure TryParse leaves v at 0, the same result as a
            ' missing name.
            Integer.TryParse(GetSetting(name).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, v)
            Return v
        End Function

        Private Shared Sub SetInteger(ByVal name As String, ByVal value As Integer)
            ' Written with the invariant culture, so GetInteger reads it back whatever the
            ' server's culture is.
            SetString(name, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Private Shared Function GetDecimal(ByVal name As String) As Decimal
            Dim v As Decimal = 0D
            ' NumberStyles.Number with the invariant culture takes "." as the decimal point and
            ' "," as a thousands separator: "1,234.50" gives 1234.50 and "7.25" gives 7.25. Text
            ' that does not parse, such as "abc", gives 0.
            Decimal.TryParse(GetSetting(name).Trim(), NumberStyles.Number, CultureInfo.InvariantCulture, v)
            Return v
        End Function

        Private Shared Sub SetDecimal(ByVal name As String, ByVal value As Decimal)
            ' Invariant formatting writes "." as the decimal point on any server culture, so
            ' GetDecimal reads back the same value. The scale is kept, so 12.50D is written as
            ' "12.50".
            SetString(name, value.ToString(CultureInfo.InvariantCulture))
        End Sub

        Private Shared Function GetDate(ByVal name As String) As Date
            Dim v As Date = Date.MinValue
            ' Parsed with the invariant culture, so the text SetDate wrote reads back on any
            ' server culture. A missing or unreadable value leaves v at Date.MinValue, which is
            ' earlier than any real date.
            Date.TryParse(GetSetting(name).Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, v)
            Return v
        End Function

        Private Shared Sub SetDate(ByVal name As String, ByVal value As Date)
            ' The fixed pattern holds whole seconds and no time-zone marker. Fractions of a second
            ' and the value's Kind are dropped, so a round trip returns the time cut to the
            ' second, as an unspecified-kind value.
            SetString(name, value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' An app setting of web.config when it is set (the security page saves the site roots
        ''' there), else the stored setting.
        ''' </summary>
        Private Shared Function ConfigOrSetting(ByVal configKey As String, ByVal name As String) As String
            ' Read from the application's configuration on every call. Nothing here caches the
            ' result.
            Dim v As String = System.Configuration.ConfigurationManager.AppSettings(configKey)
            ' The config value is trimmed and wins only when something is left. A key that is
            ' missing, empty or all spaces falls back to the stored setting, which is returned
            ' untrimmed.
            If v IsNot Nothing AndAlso v.Trim().Length > 0 Then Return v.Trim()
            Return GetString(name)
        End Function

#End Region

#Region " Settings "

        ''' <summary>Root URL of the plain (http) site, ending in "/"; web.config's StandardURL wins when set.</summary>
        Public Shared ReadOnly Property SiteStandardRoot() As String
            Get
                ' Callers such as ControlHelper.SiteUrl and the product links append relative
                ' paths like "productinfo.aspx" directly to this value. There is no setter, so it
                ' changes only through web.config or the stored row.
                Return ConfigOrSetting("StandardURL", "SiteStandardRoot")
            End Get
        End Property

        ''' <summary>Root URL of the secure (https) site, ending in "/"; web.config's SecureURL wins when set.</summary>
        Public Shared ReadOnly Property SiteSecureRoot() As String
            Get
                ' Uses the same lookup order as SiteStandardRoot, with the SecureURL key and the
                ' SiteSecureRoot row.
                Return ConfigOrSetting("SecureURL", "SiteSecureRoot")
            End Get
        End Property

        ''' <summary>Root that checkout pages are reached under: the secure root when SSL is on.</summary>
        Public Shared ReadOnly Property CheckoutRoot() As String
            Get
                ' If UseSsl is stored as "1" or "true", the secure root is used; a missing row,
                ' "0" or anything else gives the standard root. Both branches go through
                ' ConfigOrSetting, so web.config still wins for either root.
                Return If(UseSsl, SiteSecureRoot, SiteStandardRoot)
            End Get
        End Property

        ''' <summary>
        ''' The store's own address, kept field by field under names ContactAddress[Field]. The codes
        ''' are set only when stored, so an empty code leaves the address's own default.
        ''' </summary>
        Public Shared Property ContactAddress() As Contacts.Address
            Get
                ' Each read builds a fresh Address from the in-memory copy, so changing the
                ' returned object stores nothing. Assign it back to this property to save it.
                Dim a As New Contacts.Address()
                a.FirstName = GetString("ContactAddressFirstName")
                a.MiddleInitial = GetString("ContactAddressMiddleInitial")
                a.LastName = GetString("ContactAddressLastName")
                a.CompanyName = GetString("ContactAddressCompanyName")
                a.StreetLine1 = GetString("ContactAddressStreetLine1")
                a.StreetLine2 = GetString("ContactAddressStreetLine2")
                a.City = GetString("ContactAddressCity")
                a.StateName = GetString("ContactAddressStateName")
                If GetString("ContactAddressStateCode") <> "" Then a.StateCode = GetString("ContactAddressStateCode")
                a.PostalCode = GetString("ContactAddressPostalCode")
                a.CountryName = GetString("ContactAddressCountryName")
                If GetString("ContactAddressCountryCode") <> "" Then a.CountryCode = GetString("ContactAddressCountryCode")
                a.PhoneNumber = GetString("ContactAddressPhoneNumber")
                a.FaxNumber = GetString("ContactAddressFaxNumber")
                a.WebSiteURL = GetString("ContactAddressWebSiteURL")
                Return a
            End Get
            Set(ByVal value As Contacts.Address)
                ' Saves the fields one SetString at a time, each with its own database write and
                ' dictionary swap, so the fifteen writes are not one unit. A failure part way
                ' leaves the earlier fields saved and the later ones unchanged. value must not be
                ' Nothing, because its fields are read directly.
                SetString("ContactAddressFirstName", value.FirstName)
                SetString("ContactAddressMiddleInitial", value.MiddleInitial)
                SetString("ContactAddressLastName", value.LastName)
                SetString("ContactAddressCompanyName", value.CompanyName)
                SetString("ContactAddressStreetLine1", value.StreetLine1)
                SetString("ContactAddressStreetLine2", value.StreetLine2)
                SetString("ContactAddressCity", value.City)
                SetString("ContactAddressStateName", value.StateName)
                ' The codes are written even when empty. The getter then skips them, so an empty
                ' code comes back as the Address's own default rather than "".
                SetString("ContactAddressStateCode", CStr(value.StateCode))
                SetString("ContactAddressPostalCode", value.PostalCode)
                SetString("ContactAddressCountryName", value.CountryName)
                SetString("ContactAddressCountryCode", CStr(value.CountryCode))
                SetString("ContactAddressPhoneNumber", value.PhoneNumber)
                SetString("ContactAddressFaxNumber", value.FaxNumber)
                SetString("ContactAddressWebSiteURL", value.WebSiteURL)
            End Set
        End Property

        ''' <summary>
        ''' A plain string setting returned exactly as stored; it reads as "" until saved.
        ''' </summary>
        Public Shared Property AdminOrderReceiptFrom() As String
            Get
                Return GetString("AdminOrderReceiptFrom")
            End Get
            Set(ByVal value As String)
                SetString("AdminOrderReceiptFrom", value)
            End Set
        End Property
        ''' <summary>
        ''' Saved as "1" or "0". A row edited by hand to "true" also reads as True.
        ''' </summary>
        Public Shared Property AdminOrderReceiptInHtml() As Boolean
            Get
                Return GetBoolean("AdminOrderReceiptInHtml")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("AdminOrderReceiptInHtml", value)
            End Set
        End Property
        Public Shared Property AdminOrderReceiptSubject() As String
            Get
                Return GetString("AdminOrderReceiptSubject")
            End Get
            Set(ByVal value As String)
                SetString("AdminOrderReceiptSubject", value)
            End Set
        End Property
        ''' <summary>
        ''' Decimal read with the invariant culture, so a stored "10.5" gives 10.5 and a missing row
        ''' gives 0.
        ''' </summary>
        Public Shared Property AffiliateCommission() As Decimal
            Get
                Return GetDecimal("AffiliateCommission")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("AffiliateCommission", value)
            End Set
        End Property
        ''' <summary>Enum Contacts.AffiliateCommissionType, kept as Integer until that enum exists.</summary>
        Public Shared Property AffiliateCommissionType() As Integer
            Get
                ' 0 when missing. The stored number is passed through without being checked
                ' against any list of values.
                Return GetInteger("AffiliateCommissionType")
            End Get
            Set(ByVal value As Integer)
                SetInteger("AffiliateCommissionType", value)
            End Set
        End Property
        ''' <summary>
        ''' Integer setting; text that is not a whole number, such as "2.0", reads as 0.
        ''' </summary>
        Public Shared Property AffiliateConflictResolution() As Integer
            Get
                Return GetInteger("AffiliateConflictResolution")
            End Get
            Set(ByVal value As Integer)
                SetInteger("AffiliateConflictResolution", value)
            End Set
        End Property
        Public Shared Property AffiliateQueryStringName() As String
            Get
                Return GetString("AffiliateQueryStringName")
            End Get
            Set(ByVal value As String)
                SetString("AffiliateQueryStringName", value)
            End Set
        End Property
        ''' <summary>
        ''' A whole number of days, read as 0 when missing or unreadable; negative numbers are
        ''' accepted as stored.
        ''' </summary>
        Public Shared Property AffiliateReferralDays() As Integer
            Get
                Return GetInteger("AffiliateReferralDays")
            End Get
            Set(ByVal value As Integer)
                SetInteger("AffiliateReferralDays", value)
            End Set
        End Property
        Public Shared Property AffiliateSignupAllowed() As Boolean
            Get
                Return GetBoolean("AffiliateSignupAllowed")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("AffiliateSignupAllowed", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only: nothing in this class writes it. It changes only when its row is edited in
        ''' the table and Load runs again.
        ''' </summary>
        Public Shared ReadOnly Property AllowAffiliateThemes() As Boolean
            Get
                Return GetBoolean("AllowAffiliateThemes")
            End Get
        End Property
        Public Shared Property AllowFreeOrders() As Boolean
            Get
                Return GetBoolean("AllowFreeOrders")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("AllowFreeOrders", value)
            End Set
        End Property
        Public Shared Property AllowMultipleShippingAddresses() As Boolean
            Get
                Return GetBoolean("AllowMultipleShippingAddresses")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("AllowMultipleShippingAddresses", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only string, "" when no row exists.
        ''' </summary>
        Public Shared ReadOnly Property AmazonAssociateID() As String
            Get
                Return GetString("AmazonAssociateID")
            End Get
        End Property
        Public Shared Property AutoEmailStatusChanges() As Boolean
            Get
                Return GetBoolean("AutoEmailStatusChanges")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("AutoEmailStatusChanges", value)
            End Set
        End Property
        ''' <summary>
        ''' First of the read-only billing-address flags. None of them has a setter here, so each is
        ''' set in the table and picked up by the next Load, and a missing row reads as False.
        ''' </summary>
        Public Shared ReadOnly Property BillAddressRequireCompany() As Boolean
            Get
                Return GetBoolean("BillAddressRequireCompany")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressRequireFax() As Boolean
            Get
                Return GetBoolean("BillAddressRequireFax")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressRequireFirstName() As Boolean
            Get
                Return GetBoolean("BillAddressRequireFirstName")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressRequireLastName() As Boolean
            Get
                Return GetBoolean("BillAddressRequireLastName")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressRequirePhone() As Boolean
            Get
                Return GetBoolean("BillAddressRequirePhone")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressRequireWebSiteURL() As Boolean
            Get
                Return GetBoolean("BillAddressRequireWebSiteURL")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressShowCompany() As Boolean
            Get
                Return GetBoolean("BillAddressShowCompany")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressShowFax() As Boolean
            Get
                Return GetBoolean("BillAddressShowFax")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressShowMiddleInitial() As Boolean
            Get
                Return GetBoolean("BillAddressShowMiddleInitial")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressShowPhone() As Boolean
            Get
                Return GetBoolean("BillAddressShowPhone")
            End Get
        End Property
        Public Shared ReadOnly Property BillAddressShowWebSiteUrl() As Boolean
            Get
                Return GetBoolean("BillAddressShowWebSiteUrl")
            End Get
        End Property
        ''' <summary>
        ''' Returned untrimmed; "" when nothing is stored.
        ''' </summary>
        Public Shared Property CCProcessorID() As String
            Get
                Return GetString("CCProcessorID")
            End Get
            Set(ByVal value As String)
                SetString("CCProcessorID", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False until stored as "1" or "true".
        ''' </summary>
        Public Shared Property ChargeAtCheckout() As Boolean
            Get
                Return GetBoolean("ChargeAtCheckout")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("ChargeAtCheckout", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag; the tax rates themselves are in bvc_Tax and are not read here.
        ''' </summary>
        Public Shared Property ChargeTaxOnShipping() As Boolean
            Get
                Return GetBoolean("ChargeTaxOnShipping")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("ChargeTaxOnShipping", value)
            End Set
        End Property
        Public Shared Property CheckoutShowSpecialInstructions() As Boolean
            Get
                Return GetBoolean("CheckoutShowSpecialInstructions")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("CheckoutShowSpecialInstructions", value)
            End Set
        End Property
        ''' <summary>
        ''' The three clean-up intervals are separate integers. Each reads as 0 when missing or when
        ''' its text, such as "7 days", does not parse.
        ''' </summary>
        Public Shared Property CleanUpCartDays() As Integer
            Get
                Return GetInteger("CleanUpCartDays")
            End Get
            Set(ByVal value As Integer)
                SetInteger("CleanUpCartDays", value)
            End Set
        End Property
        Public Shared Property CleanUpCCDays() As Integer
            Get
                Return GetInteger("CleanUpCCDays")
            End Get
            Set(ByVal value As Integer)
                SetInteger("CleanUpCCDays", value)
            End Set
        End Property
        Public Shared Property CleanUpIntervalDays() As Integer
            Get
                Return GetInteger("CleanUpIntervalDays")
            End Get
            Set(ByVal value As Integer)
                SetInteger("CleanUpIntervalDays", value)
            End Set
        End Property
        ''' <summary>
        ''' Date.MinValue until it is first saved. Saving drops fractions of a second, so a value
        ''' read back may be up to a second earlier than the one saved.
        ''' </summary>
        Public Shared Property CleanUpLastRun() As Date
            Get
                Return GetDate("CleanUpLastRun")
            End Get
            Set(ByVal value As Date)
                SetDate("CleanUpLastRun", value)
            End Set
        End Property
        ''' <summary>
        ''' String setting kept exactly as entered; no format check is made here.
        ''' </summary>
        Public Shared Property ContactEmail() As String
            Get
                Return GetString("ContactEmail")
            End Get
            Set(ByVal value As String)
                SetString("ContactEmail", value)
            End Set
        End Property
        Public Shared Property Copyright() As String
            Get
                Return GetString("Copyright")
            End Get
            Set(ByVal value As String)
                SetString("Copyright", value)
            End Set
        End Property
        ''' <summary>Enum Orders.OrderSearchDateRange, kept as Integer until that enum exists.</summary>
        Public Shared Property DefaultOrderManagerDateRange() As Integer
            Get
                ' 0 when missing. The number is returned without being checked against any member
                ' list.
                Return GetInteger("DefaultOrderManagerDateRange")
            End Get
            Set(ByVal value As Integer)
                SetInteger("DefaultOrderManagerDateRange", value)
            End Set
        End Property
        ''' <summary>
        ''' DisableInventory and DisableStrictInventory are two independent flags. Nothing here
        ''' makes one follow from the other.
        ''' </summary>
        Public Shared Property DisableInventory() As Boolean
            Get
                Return GetBoolean("DisableInventory")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("DisableInventory", value)
            End Set
        End Property
        Public Shared Property DisableStrictInventory() As Boolean
            Get
                Return GetBoolean("DisableStrictInventory")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("DisableStrictInventory", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property EmailDropShipperOnAuthorization() As Boolean
            Get
                Return GetBoolean("EmailDropShipperOnAuthorization")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("EmailDropShipperOnAuthorization", value)
            End Set
        End Property
        ''' <summary>
        ''' Address text as stored; nothing here checks its form.
        ''' </summary>
        Public Shared Property EmailMerchantAddress() As String
            Get
                Return GetString("EmailMerchantAddress")
            End Get
            Set(ByVal value As String)
                SetString("EmailMerchantAddress", value)
            End Set
        End Property
        Public Shared Property EmailMerchantFlag() As Boolean
            Get
                Return GetBoolean("EmailMerchantFlag")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("EmailMerchantFlag", value)
            End Set
        End Property
        ''' <summary>
        ''' The FedEx strings are each stored under their own name and returned untrimmed, "" until
        ''' saved.
        ''' </summary>
        Public Shared Property FedExAccountNumber() As String
            Get
                Return GetString("FedExAccountNumber")
            End Get
            Set(ByVal value As String)
                SetString("FedExAccountNumber", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, saved as "1" or "0".
        ''' </summary>
        Public Shared Property FedExAlwaysUseResidential() As Boolean
            Get
                Return GetBoolean("FedExAlwaysUseResidential")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("FedExAlwaysUseResidential", value)
            End Set
        End Property
        Public Shared Property FedExCustomerNumber() As String
            Get
                Return GetString("FedExCustomerNumber")
            End Get
            Set(ByVal value As String)
                SetString("FedExCustomerNumber", value)
            End Set
        End Property
        Public Shared Property FedExDropOffType() As String
            Get
                Return GetString("FedExDropOffType")
            End Get
            Set(ByVal value As String)
                SetString("FedExDropOffType", value)
            End Set
        End Property
        Public Shared Property FedExMeterNumber() As String
            Get
                Return GetString("FedExMeterNumber")
            End Get
            Set(ByVal value As String)
                SetString("FedExMeterNumber", value)
            End Set
        End Property
        ''' <summary>
        ''' A URL string returned as stored. Unlike the site roots, it is not looked up in
        ''' web.config first.
        ''' </summary>
        Public Shared Property FedExServiceURL() As String
            Get
                Return GetString("FedExServiceURL")
            End Get
            Set(ByVal value As String)
                SetString("FedExServiceURL", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only, like the other two ForgotPassword settings below; they change only in the
        ''' table and reach memory on Load.
        ''' </summary>
        Public Shared ReadOnly Property ForgotPasswordMailFrom() As String
            Get
                Return GetString("ForgotPasswordMailFrom")
            End Get
        End Property
        Public Shared ReadOnly Property ForgotPasswordMailInHtml() As Boolean
            Get
                Return GetBoolean("ForgotPasswordMailInHtml")
            End Get
        End Property
        Public Shared ReadOnly Property ForgotPasswordMailSubject() As String
            Get
                Return GetString("ForgotPasswordMailSubject")
            End Get
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property GiftCertificatesAllowed() As Boolean
            Get
                Return GetBoolean("GiftCertificatesAllowed")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("GiftCertificatesAllowed", value)
            End Set
        End Property
        ''' <summary>
        ''' GiftCertificatesMaximum and GiftCertificatesMinimum are independent decimals. Nothing
        ''' here keeps the minimum at or below the maximum.
        ''' </summary>
        Public Shared Property GiftCertificatesMaximum() As Decimal
            Get
                Return GetDecimal("GiftCertificatesMaximum")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("GiftCertificatesMaximum", value)
            End Set
        End Property
        Public Shared Property GiftCertificatesMinimum() As Decimal
            Get
                Return GetDecimal("GiftCertificatesMinimum")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("GiftCertificatesMinimum", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only flag, False when missing.
        ''' </summary>
        Public Shared ReadOnly Property GiftWrapEnabled() As Boolean
            Get
                Return GetBoolean("GiftWrapEnabled")
            End Get
        End Property
        ''' <summary>
        ''' Decimal read with "." as the decimal point; a stored "2,50" is not read as two and a
        ''' half.
        ''' </summary>
        Public Shared Property HandlingFee() As Decimal
            Get
                Return GetDecimal("HandlingFee")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("HandlingFee", value)
            End Set
        End Property
        Public Shared Property HandlingFeeType() As Shipping.HandlingFeeType
            Get
                ' The Integer is converted to the enum without a check. An unknown number such as
                ' 9 comes back as 9 with no named member, and a missing row gives 0.
                Return GetInteger("HandlingFeeType")
            End Get
            Set(ByVal value As Shipping.HandlingFeeType)
                ' The enum is stored as its underlying number, so renumbering its members would
                ' change what stored rows mean.
                SetInteger("HandlingFeeType", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only sizes, 0 when missing. The medium pair is not read by ControlHelper.ImageTag,
        ''' which uses only the small and tiny pairs.
        ''' </summary>
        Public Shared ReadOnly Property ImagesMediumHeight() As Integer
            Get
                Return GetInteger("ImagesMediumHeight")
            End Get
        End Property
        Public Shared ReadOnly Property ImagesMediumWidth() As Integer
            Get
                Return GetInteger("ImagesMediumWidth")
            End Get
        End Property
        ''' <summary>
        ''' ControlHelper.ImageTag uses the small pair for images that are not tiny, as max-height
        ''' and max-width in pixels. A value of 0, or a missing row, adds no limit on that side:
        ''' width 120 with height 0 gives style "max-width:120px;".
        ''' </summary>
        Public Shared ReadOnly Property ImagesSmallHeight() As Integer
            Get
                Return GetInteger("ImagesSmallHeight")
            End Get
        End Property
        Public Shared ReadOnly Property ImagesSmallWidth() As Integer
            Get
                Return GetInteger("ImagesSmallWidth")
            End Get
        End Property
        ''' <summary>
        ''' The tiny pair works like the small pair in ControlHelper.ImageTag. If both are 0, the
        ''' img tag gets no style attribute at all.
        ''' </summary>
        Public Shared ReadOnly Property ImagesTinyHeight() As Integer
            Get
                Return GetInteger("ImagesTinyHeight")
            End Get
        End Property
        Public Shared ReadOnly Property ImagesTinyWidth() As Integer
            Get
                Return GetInteger("ImagesTinyWidth")
            End Get
        End Property
        ''' <summary>
        ''' String as stored, "" when missing.
        ''' </summary>
        Public Shared Property InventoryLowEmail() As String
            Get
                Return GetString("InventoryLowEmail")
            End Get
            Set(ByVal value As String)
                SetString("InventoryLowEmail", value)
            End Set
        End Property
        ''' <summary>
        ''' Whole number of hours, 0 when missing or not a whole number.
        ''' </summary>
        Public Shared Property InventoryLowHours() As Integer
            Get
                Return GetInteger("InventoryLowHours")
            End Get
            Set(ByVal value As Integer)
                SetInteger("InventoryLowHours", value)
            End Set
        End Property
        ''' <summary>
        ''' Date.MinValue until first saved, like CleanUpLastRun, and saved to the whole second.
        ''' </summary>
        Public Shared Property InventoryLowLastRun() As Date
            Get
                Return GetDate("InventoryLowLastRun")
            End Get
            Set(ByVal value As Date)
                SetDate("InventoryLowLastRun", value)
            End Set
        End Property
        Public Shared Property LastOrderNumber() As Integer
            Get
                ' Read from this application's in-memory copy. The setter updates both the table
                ' and this copy, but a change made through another copy is seen here only after
                ' Load.
                Return GetInteger("LastOrderNumber")
            End Get
            Set(ByVal value As Integer)
                SetInteger("LastOrderNumber", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property MainMenuShowCategories() As Boolean
            Get
                Return GetBoolean("MainMenuShowCategories")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("MainMenuShowCategories", value)
            End Set
        End Property
        ''' <summary>
        ''' 0 when missing; no upper or lower bound is applied here.
        ''' </summary>
        Public Shared Property MenuMaxTabs() As Integer
            Get
                Return GetInteger("MenuMaxTabs")
            End Get
            Set(ByVal value As Integer)
                SetInteger("MenuMaxTabs", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property MergeCartItems() As Boolean
            Get
                Return GetBoolean("MergeCartItems")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("MergeCartItems", value)
            End Set
        End Property
        ''' <summary>
        ''' MetaDescription and MetaKeywords are returned exactly as stored. No trimming or HTML
        ''' encoding is done here.
        ''' </summary>
        Public Shared Property MetaDescription() As String
            Get
                Return GetString("MetaDescription")
            End Get
            Set(ByVal value As String)
                SetString("MetaDescription", value)
            End Set
        End Property
        Public Shared Property MetaKeywords() As String
            Get
                Return GetString("MetaKeywords")
            End Get
            Set(ByVal value As String)
                SetString("MetaKeywords", value)
            End Set
        End Property
        ''' <summary>
        ''' NewProductBadgeAllowed and NewProductBadgeDays are stored separately. The day count is
        ''' kept even when the badge flag is False.
        ''' </summary>
        Public Shared Property NewProductBadgeAllowed() As Boolean
            Get
                Return GetBoolean("NewProductBadgeAllowed")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("NewProductBadgeAllowed", value)
            End Set
        End Property
        Public Shared Property NewProductBadgeDays() As Integer
            Get
                Return GetInteger("NewProductBadgeDays")
            End Get
            Set(ByVal value As Integer)
                SetInteger("NewProductBadgeDays", value)
            End Set
        End Property
        ''' <summary>
        ''' The order limits and minimums are four separate settings: two decimals and two integers.
        ''' Each reads as 0 when missing, and nothing here checks one against another.
        ''' </summary>
        Public Shared Property OrderLimitAmount() As Decimal
            Get
                Return GetDecimal("OrderLimitAmount")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("OrderLimitAmount", value)
            End Set
        End Property
        Public Shared Property OrderLimitQuantity() As Integer
            Get
                Return GetInteger("OrderLimitQuantity")
            End Get
            Set(ByVal value As Integer)
                SetInteger("OrderLimitQuantity", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only flag, False when missing.
        ''' </summary>
        Public Shared ReadOnly Property OrderManagerHideCustomerName() As Boolean
            Get
                Return GetBoolean("OrderManagerHideCustomerName")
            End Get
        End Property
        Public Shared Property OrderMinimumAmount() As Decimal
            Get
                Return GetDecimal("OrderMinimumAmount")
            End Get
            Set(ByVal value As Decimal)
                SetDecimal("OrderMinimumAmount", value)
            End Set
        End Property
        Public Shared Property OrderMinimumQuantity() As Integer
            Get
                Return GetInteger("OrderMinimumQuantity")
            End Get
            Set(ByVal value As Integer)
                SetInteger("OrderMinimumQuantity", value)
            End Set
        End Property
        ''' <summary>
        ''' OrderNumberStepHigh and OrderNumberStepLow are two integers saved separately. Nothing
        ''' here relates them to each other or to LastOrderNumber.
        ''' </summary>
        Public Shared Property OrderNumberStepHigh() As Integer
            Get
                Return GetInteger("OrderNumberStepHigh")
            End Get
            Set(ByVal value As Integer)
                SetInteger("OrderNumberStepHigh", value)
            End Set
        End Property
        Public Shared Property OrderNumberStepLow() As Integer
            Get
                Return GetInteger("OrderNumberStepLow")
            End Get
            Set(ByVal value As Integer)
                SetInteger("OrderNumberStepLow", value)
            End Set
        End Property
        ''' <summary>
        ''' String as stored, "" when missing.
        ''' </summary>
        Public Shared Property OrderUpdateFrom() As String
            Get
                Return GetString("OrderUpdateFrom")
            End Get
            Set(ByVal value As String)
                SetString("OrderUpdateFrom", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag saved as "1" or "0".
        ''' </summary>
        Public Shared Property OrderUpdateInHTML() As Boolean
            Get
                Return GetBoolean("OrderUpdateInHTML")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("OrderUpdateInHTML", value)
            End Set
        End Property
        Public Shared Property OrderUpdateSubject() As String
            Get
                Return GetString("OrderUpdateSubject")
            End Get
            Set(ByVal value As String)
                SetString("OrderUpdateSubject", value)
            End Set
        End Property
        ''' <summary>
        ''' The pager strings come back untrimmed, so spaces stored in PagerSpacer, PagerPrefix and
        ''' PagerSuffix are kept.
        ''' </summary>
        Public Shared Property PagerLast() As String
            Get
                Return GetString("PagerLast")
            End Get
            Set(ByVal value As String)
                SetString("PagerLast", value)
            End Set
        End Property
        Public Shared Property PagerNext() As String
            Get
                Return GetString("PagerNext")
            End Get
            Set(ByVal value As String)
                SetString("PagerNext", value)
            End Set
        End Property
        Public Shared Property PagerPrefix() As String
            Get
                Return GetString("PagerPrefix")
            End Get
            Set(ByVal value As String)
                SetString("PagerPrefix", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property PagerShowNextLast() As Boolean
            Get
                Return GetBoolean("PagerShowNextLast")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PagerShowNextLast", value)
            End Set
        End Property
        Public Shared Property PagerSpacer() As String
            Get
                Return GetString("PagerSpacer")
            End Get
            Set(ByVal value As String)
                SetString("PagerSpacer", value)
            End Set
        End Property
        Public Shared Property PagerSuffix() As String
            Get
                Return GetString("PagerSuffix")
            End Get
            Set(ByVal value As String)
                SetString("PagerSuffix", value)
            End Set
        End Property
        ''' <summary>
        ''' One description string per payment kind, each "" until saved.
        ''' </summary>
        Public Shared Property PaymentDescriptionCheck() As String
            Get
                Return GetString("PaymentDescriptionCheck")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionCheck", value)
            End Set
        End Property
        Public Shared Property PaymentDescriptionEmail() As String
            Get
                Return GetString("PaymentDescriptionEmail")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionEmail", value)
            End Set
        End Property
        Public Shared Property PaymentDescriptionFax() As String
            Get
                Return GetString("PaymentDescriptionFax")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionFax", value)
            End Set
        End Property
        Public Shared Property PaymentDescriptionPayPal() As String
            Get
                Return GetString("PaymentDescriptionPayPal")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionPayPal", value)
            End Set
        End Property
        Public Shared Property PaymentDescriptionPurchaseOrder() As String
            Get
                Return GetString("PaymentDescriptionPurchaseOrder")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionPurchaseOrder", value)
            End Set
        End Property
        Public Shared Property PaymentDescriptionTelephone() As String
            Get
                Return GetString("PaymentDescriptionTelephone")
            End Get
            Set(ByVal value As String)
                SetString("PaymentDescriptionTelephone", value)
            End Set
        End Property
        ''' <summary>
        ''' One flag per payment kind, each stored under its own name. Each reads as False until
        ''' stored as "1" or "true", so a new store starts with all of them off.
        ''' </summary>
        Public Shared Property PaymentEnabledCheck() As Boolean
            Get
                Return GetBoolean("PaymentEnabledCheck")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledCheck", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledCreditCard() As Boolean
            Get
                Return GetBoolean("PaymentEnabledCreditCard")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledCreditCard", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledEmail() As Boolean
            Get
                Return GetBoolean("PaymentEnabledEmail")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledEmail", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledFax() As Boolean
            Get
                Return GetBoolean("PaymentEnabledFax")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledFax", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledPayPal() As Boolean
            Get
                Return GetBoolean("PaymentEnabledPayPal")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledPayPal", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledPurchaseOrder() As Boolean
            Get
                Return GetBoolean("PaymentEnabledPurchaseOrder")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledPurchaseOrder", value)
            End Set
        End Property
        Public Shared Property PaymentEnabledTelephone() As Boolean
            Get
                Return GetBoolean("PaymentEnabledTelephone")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("PaymentEnabledTelephone", value)
            End Set
        End Property
        ''' <summary>
        ''' One instructions string per payment kind, returned exactly as stored.
        ''' </summary>
        Public Shared Property PaymentInstructionsCheck() As String
            Get
                Return GetString("PaymentInstructionsCheck")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsCheck", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsCreditCard() As String
            Get
                Return GetString("PaymentInstructionsCreditCard")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsCreditCard", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsEmail() As String
            Get
                Return GetString("PaymentInstructionsEmail")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsEmail", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsFax() As String
            Get
                Return GetString("PaymentInstructionsFax")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsFax", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsPayPal() As String
            Get
                Return GetString("PaymentInstructionsPayPal")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsPayPal", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsPurchaseOrder() As String
            Get
                Return GetString("PaymentInstructionsPurchaseOrder")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsPurchaseOrder", value)
            End Set
        End Property
        Public Shared Property PaymentInstructionsTelephone() As String
            Get
                Return GetString("PaymentInstructionsTelephone")
            End Get
            Set(ByVal value As String)
                SetString("PaymentInstructionsTelephone", value)
            End Set
        End Property
        ''' <summary>
        ''' Stored as given; nothing here checks its length or case.
        ''' </summary>
        Public Shared Property PayPalCurrencyCode() As String
            Get
                Return GetString("PayPalCurrencyCode")
            End Get
            Set(ByVal value As String)
                SetString("PayPalCurrencyCode", value)
            End Set
        End Property
        Public Shared Property PayPalItemDescription() As String
            Get
                Return GetString("PayPalItemDescription")
            End Get
            Set(ByVal value As String)
                SetString("PayPalItemDescription", value)
            End Set
        End Property
        ''' <summary>
        ''' String as stored, "" when missing.
        ''' </summary>
        Public Shared Property PayPalUsername() As String
            Get
                Return GetString("PayPalUsername")
            End Get
            Set(ByVal value As String)
                SetString("PayPalUsername", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only string; it changes only in the table.
        ''' </summary>
        Public Shared ReadOnly Property PoweredByAffiliateID() As String
            Get
                Return GetString("PoweredByAffiliateID")
            End Get
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property RequireCvv() As Boolean
            Get
                Return GetBoolean("RequireCvv")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("RequireCvv", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, saved as "1" or "0".
        ''' </summary>
        Public Shared Property RequireTermsAgreement() As Boolean
            Get
                Return GetBoolean("RequireTermsAgreement")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("RequireTermsAgreement", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property ReturnFormAllowed() As Boolean
            Get
                Return GetBoolean("ReturnFormAllowed")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("ReturnFormAllowed", value)
            End Set
        End Property
        ''' <summary>
        ''' Address text as stored; no form check is made here.
        ''' </summary>
        Public Shared Property ReturnFormEmail() As String
            Get
                Return GetString("ReturnFormEmail")
            End Get
            Set(ByVal value As String)
                SetString("ReturnFormEmail", value)
            End Set
        End Property
        ''' <summary>
        ''' SearchResultsColumns and SearchResultsRows each read as 0 when missing. Nothing here
        ''' replaces 0 with a default.
        ''' </summary>
        Public Shared Property SearchResultsColumns() As Integer
            Get
                Return GetInteger("SearchResultsColumns")
            End Get
            Set(ByVal value As Integer)
                SetInteger("SearchResultsColumns", value)
            End Set
        End Property
        ''' <summary>Enum Catalog.CategoryDisplayType, kept as Integer until that enum exists.</summary>
        Public Shared Property SearchResultsDisplayStyle() As Integer
            Get
                ' 0 when missing; passed through as a plain number.
                Return GetInteger("SearchResultsDisplayStyle")
            End Get
            Set(ByVal value As Integer)
                SetInteger("SearchResultsDisplayStyle", value)
            End Set
        End Property
        Public Shared Property SearchResultsRows() As Integer
            Get
                Return GetInteger("SearchResultsRows")
            End Get
            Set(ByVal value As Integer)
                SetInteger("SearchResultsRows", value)
            End Set
        End Property
        ''' <summary>
        ''' First of the read-only shipping-address flags. They match the billing ones name for
        ''' name, but each is a separate row, so billing and shipping can differ.
        ''' </summary>
        Public Shared ReadOnly Property ShipAddressRequireCompany() As Boolean
            Get
                Return GetBoolean("ShipAddressRequireCompany")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressRequireFax() As Boolean
            Get
                Return GetBoolean("ShipAddressRequireFax")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressRequireFirstName() As Boolean
            Get
                Return GetBoolean("ShipAddressRequireFirstName")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressRequireLastName() As Boolean
            Get
                Return GetBoolean("ShipAddressRequireLastName")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressRequirePhone() As Boolean
            Get
                Return GetBoolean("ShipAddressRequirePhone")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressRequireWebSiteURL() As Boolean
            Get
                Return GetBoolean("ShipAddressRequireWebSiteURL")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressShowCompany() As Boolean
            Get
                Return GetBoolean("ShipAddressShowCompany")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressShowFax() As Boolean
            Get
                Return GetBoolean("ShipAddressShowFax")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressShowMiddleInitial() As Boolean
            Get
                Return GetBoolean("ShipAddressShowMiddleInitial")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressShowPhone() As Boolean
            Get
                Return GetBoolean("ShipAddressShowPhone")
            End Get
        End Property
        Public Shared ReadOnly Property ShipAddressShowWebSiteURL() As Boolean
            Get
                Return GetBoolean("ShipAddressShowWebSiteURL")
            End Get
        End Property
        ''' <summary>
        ''' Message text returned as stored, with no encoding here.
        ''' </summary>
        Public Shared Property ShippingNoAvailableMethodsMessage() As String
            Get
                Return GetString("ShippingNoAvailableMethodsMessage")
            End Get
            Set(ByVal value As String)
                SetString("ShippingNoAvailableMethodsMessage", value)
            End Set
        End Property
        Public Shared Property ShippingRealTimeProvider() As Shipping.RealTimeProvider
            Get
                ' The Integer is converted to the enum without a check, as with HandlingFeeType,
                ' so a missing row gives 0.
                Return GetInteger("ShippingRealTimeProvider")
            End Get
            Set(ByVal value As Shipping.RealTimeProvider)
                ' Stored as the enum's number.
                SetInteger("ShippingRealTimeProvider", value)
            End Set
        End Property
        ''' <summary>
        ''' The UPS account and login strings are each stored under their own name and returned
        ''' untrimmed.
        ''' </summary>
        Public Shared Property ShippingUpsAccountNumber() As String
            Get
                Return GetString("ShippingUpsAccountNumber")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUpsAccountNumber", value)
            End Set
        End Property
        Public Shared Property ShippingUpsDefaultAccountNumber() As String
            Get
                Return GetString("ShippingUpsDefaultAccountNumber")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUpsDefaultAccountNumber", value)
            End Set
        End Property
        ''' <summary>
        ''' A plain integer. It is stored separately from UpsRatesPackageType, and the two are not
        ''' kept in step.
        ''' </summary>
        Public Shared Property ShippingUpsDefaultPackaging() As Integer
            Get
                Return GetInteger("ShippingUpsDefaultPackaging")
            End Get
            Set(ByVal value As Integer)
                SetInteger("ShippingUpsDefaultPackaging", value)
            End Set
        End Property
        ''' <summary>
        ''' 0 when missing or not a whole number.
        ''' </summary>
        Public Shared Property ShippingUpsDefaultPaymentMethod() As Integer
            Get
                Return GetInteger("ShippingUpsDefaultPaymentMethod")
            End Get
            Set(ByVal value As Integer)
                SetInteger("ShippingUpsDefaultPaymentMethod", value)
            End Set
        End Property
        ''' <summary>
        ''' 0 when missing or not a whole number.
        ''' </summary>
        Public Shared Property ShippingUpsDefaultService() As Integer
            Get
                Return GetInteger("ShippingUpsDefaultService")
            End Get
            Set(ByVal value As Integer)
                SetInteger("ShippingUpsDefaultService", value)
            End Set
        End Property
        Public Shared Property ShippingUpsLicense() As String
            Get
                Return GetString("ShippingUpsLicense")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUpsLicense", value)
            End Set
        End Property
        Public Shared Property ShippingUpsPassword() As String
            Get
                Return GetString("ShippingUpsPassword")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUpsPassword", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only, unlike the other UPS strings. It changes only in the table.
        ''' </summary>
        Public Shared ReadOnly Property ShippingUpsServer() As String
            Get
                Return GetString("ShippingUpsServer")
            End Get
        End Property
        Public Shared Property ShippingUpsUsername() As String
            Get
                Return GetString("ShippingUpsUsername")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUpsUsername", value)
            End Set
        End Property
        ''' <summary>
        ''' The USPostal strings are stored separately and returned as saved, "" when missing.
        ''' </summary>
        Public Shared Property ShippingUSPostalPassword() As String
            Get
                Return GetString("ShippingUSPostalPassword")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUSPostalPassword", value)
            End Set
        End Property
        Public Shared Property ShippingUSPostalServer() As String
            Get
                Return GetString("ShippingUSPostalServer")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUSPostalServer", value)
            End Set
        End Property
        Public Shared Property ShippingUSPostalUsername() As String
            Get
                Return GetString("ShippingUSPostalUsername")
            End Get
            Set(ByVal value As String)
                SetString("ShippingUSPostalUsername", value)
            End Set
        End Property
        ''' <summary>
        ''' The ShipUrl strings are returned untrimmed, "" until saved.
        ''' </summary>
        Public Shared Property ShipUrlFedEx() As String
            Get
                Return GetString("ShipUrlFedEx")
            End Get
            Set(ByVal value As String)
                SetString("ShipUrlFedEx", value)
            End Set
        End Property
        Public Shared Property ShipUrlUps() As String
            Get
                Return GetString("ShipUrlUps")
            End Get
            Set(ByVal value As String)
                SetString("ShipUrlUps", value)
            End Set
        End Property
        Public Shared Property ShipUrlUsps() As String
            Get
                Return GetString("ShipUrlUsps")
            End Get
            Set(ByVal value As String)
                SetString("ShipUrlUsps", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, False when missing.
        ''' </summary>
        Public Shared Property ShowHomeLinkInCategoryTree() As Boolean
            Get
                Return GetBoolean("ShowHomeLinkInCategoryTree")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("ShowHomeLinkInCategoryTree", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only flag, False when missing.
        ''' </summary>
        Public Shared ReadOnly Property ShowImagesInCart() As Boolean
            Get
                Return GetBoolean("ShowImagesInCart")
            End Get
        End Property
        Public Shared ReadOnly Property ShowMiniCartTotals() As Boolean
            Get
                Return GetBoolean("ShowMiniCartTotals")
            End Get
        End Property
        ''' <summary>
        ''' Read-only flag; it changes only in the table.
        ''' </summary>
        Public Shared ReadOnly Property ShowPoweredBy() As Boolean
            Get
                Return GetBoolean("ShowPoweredBy")
            End Get
        End Property
        ''' <summary>
        ''' Boolean flag saved as "1" or "0".
        ''' </summary>
        Public Shared Property ShowSubCategoriesWithProducts() As Boolean
            Get
                Return GetBoolean("ShowSubCategoriesWithProducts")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("ShowSubCategoriesWithProducts", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only and returned untrimmed, "" when missing. Nothing here checks it against known
        ''' culture names.
        ''' </summary>
        Public Shared ReadOnly Property SiteCultureCode() As String
            Get
                Return GetString("SiteCultureCode")
            End Get
        End Property
        ''' <summary>
        ''' String as stored, "" when missing.
        ''' </summary>
        Public Shared Property SiteName() As String
            Get
                Return GetString("SiteName")
            End Get
            Set(ByVal value As String)
                SetString("SiteName", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag. StoreClosedDescription is kept as its own row, whether the store is closed
        ''' or not.
        ''' </summary>
        Public Shared Property StoreClosed() As Boolean
            Get
                Return GetBoolean("StoreClosed")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("StoreClosed", value)
            End Set
        End Property
        Public Shared Property StoreClosedDescription() As String
            Get
                Return GetString("StoreClosedDescription")
            End Get
            Set(ByVal value As String)
                SetString("StoreClosedDescription", value)
            End Set
        End Property
        ''' <summary>
        ''' The store's theme: the path of its style sheet under the site root ("styles.css", the
        ''' default, or "themes/Name/styles.css"); see PersonalizationServices.
        ''' </summary>
        Public Shared Property StyleSheet() As String
            Get
                ' A missing row gives "" here. This getter fills in no default path.
                Return GetString("StyleSheet")
            End Get
            Set(ByVal value As String)
                SetString("StyleSheet", value)
            End Set
        End Property
        ''' <summary>The UPS package type that real-time UPS rates are asked for.</summary>
        Public Shared Property UpsRatesPackageType() As BVSoftware.UPS.OnlineTools.PackagingType
            Get
                ' The explicit CType accepts any stored integer, named member or not, and a
                ' missing row gives the member with value 0 if one exists.
                Return CType(GetInteger("UpsRatesPackageType"), BVSoftware.UPS.OnlineTools.PackagingType)
            End Get
            Set(ByVal value As BVSoftware.UPS.OnlineTools.PackagingType)
                ' The enum is passed to SetInteger and saved as its underlying number.
                SetInteger("UpsRatesPackageType", value)
            End Set
        End Property
        ''' <summary>How UPS collects the store's parcels, for real-time UPS rates.</summary>
        Public Shared Property UpsRatesPickupType() As Shipping.UPS.OnlineTools.PickupType
            Get
                ' Converted the same way as UpsRatesPackageType, so an unreadable value gives 0.
                Return CType(GetInteger("UpsRatesPickupType"), Shipping.UPS.OnlineTools.PickupType)
            End Get
            Set(ByVal value As Shipping.UPS.OnlineTools.PickupType)
                SetInteger("UpsRatesPickupType", value)
            End Set
        End Property
        ''' <summary>
        ''' Boolean flag, separate from FedExAlwaysUseResidential.
        ''' </summary>
        Public Shared Property UpsRatesResidential() As Boolean
            Get
                Return GetBoolean("UpsRatesResidential")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("UpsRatesResidential", value)
            End Set
        End Property
        ''' <summary>
        ''' Read-only, "" when missing; it changes only in the table.
        ''' </summary>
        Public Shared ReadOnly Property UserCookieName() As String
            Get
                Return GetString("UserCookieName")
            End Get
        End Property
        Public Shared Property UseSsl() As Boolean
            Get
                ' Also decides which root CheckoutRoot returns.
                Return GetBoolean("UseSsl")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("UseSsl", value)
            End Set
        End Property
        ''' <summary>
        ''' A separate flag: CheckoutRoot does not read it.
        ''' </summary>
        Public Shared Property UseSslForAdmin() As Boolean
            Get
                Return GetBoolean("UseSslForAdmin")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("UseSslForAdmin", value)
            End Set
        End Property
        Public Shared Property WebFarmUseApplicationSettingsServices() As Boolean
            Get
                ' Boolean flag, False when missing.
                Return GetBoolean("WebFarmUseApplicationSettingsServices")
            End Get
            Set(ByVal value As Boolean)
                SetBoolean("WebFarmUseApplicationSettingsServices", value)
            End Set
        End Property
        Public Shared ReadOnly Property WishListShowOnCart() As Boolean
            Get
                ' Read-only flag, False when missing.
                Return GetBoolean("WishListShowOnCart")
            End Get
        End Property

#End Region

    End Class

End Namespace
