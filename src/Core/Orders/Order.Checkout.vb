Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' What checkout adds to an order: its customer, its billing address, the full shipping
    ''' address (names and phone beside the street, city, region and country), the packages that
    ''' ship, and its payments (bvc_OrderPayment).
    ''' </summary>
    Partial Public Class Order

        Private _BillingAddress As New Contacts.Address
        Private _Packages() As Shipping.Package = New Shipping.Package() {}
        Private _Payments() As OrderPayment = New OrderPayment() {}

        ''' <summary>The user (bvc_User.ID) the order belongs to; 0 for a visitor not signed in.</summary>
        Public Property UserID As Integer
        ''' <summary>The user name of the user the order belongs to.</summary>
        Public Property UserName As String = ""

        ''' <summary>
        ''' The address the order is billed to.
        ''' </summary>
        Public Property BillingAddress() As Contacts.Address
            Get
                Return _BillingAddress
            End Get
            Set(ByVal value As Contacts.Address)
                _BillingAddress = value
            End Set
        End Property

        ''' <summary>
        ''' The packages of the items that ship, each going to the order's shipping address; empty
        ''' when nothing of the order ships.
        ''' </summary>
        Public ReadOnly Property Packages() As Shipping.Package()
            Get
                Return _Packages
            End Get
        End Property

        ''' <summary>
        ''' The order's payment records, oldest first. Settable so that an order sent to the web
        ''' services carries its payments.
        ''' </summary>
        Public Property Payments() As OrderPayment()
            Get
                Return _Payments
            End Get
            Set(ByVal value As OrderPayment())
                _Payments = value
            End Set
        End Property

        ''' <summary>
        ''' True when at least one line of the order ships (is not marked NonShipping).
        ''' </summary>
        Public ReadOnly Property HasShippingItems() As Boolean
            Get
                Return CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_LineItem WHERE OrderID = @p0 AND NonShipping = 0", ID)) > 0
            End Get
        End Property

        ''' <summary>
        ''' Makes the order's packages again from its lines: one package, to the shipping address,
        ''' when anything ships; none otherwise. An order with stored packages has those instead.
        ''' </summary>
        Public Sub GeneratePackages()
            If LoadStoredPackages() Then Return
            If HasShippingItems Then
                _Packages = New Shipping.Package() {New Shipping.Package(Me)}
            Else
                _Packages = New Shipping.Package() {}
            End If
        End Sub

        ''' <summary>
        ''' Works the totals out again (Calculate), then sets each gift certificate received on the
        ''' order to what it covers: in turn, the certificate's balance or what is left of the grand
        ''' total after the certificates before it, whichever is less. Changed amounts are stored.
        ''' </summary>
        Public Sub CalculateGiftCertificateAmounts()
            Calculate()
            Dim covered As Decimal = 0
            For Each p As OrderPayment In _Payments
                If p.PaymentType = Interfaces.PaymentRecordType.Received AndAlso p.PaymentMethod = Interfaces.PaymentMethod.GiftCertificate Then
                    Dim balance As Decimal = 0
                    Dim cert As Payment.GiftCertificate = PaymentServices.GiftCertificates.GetCertificate(p.GiftCertificateNumber)
                    If cert IsNot Nothing Then balance = cert.AmountRemaining
                    Dim amount As Decimal = Math.Max(0D, Math.Min(balance, GrandTotal - covered))
                    If amount <> p.Amount Then
                        p.Amount = amount
                        Db.Execute("UPDATE bvc_OrderPayment SET Amount = @p0 WHERE ID = @p1", p.Amount, p.ID)
                    End If
                    covered += amount
                End If
            Next
        End Sub

        ''' <summary>
        ''' What remains to pay of the grand total after the gift certificates received on the
        ''' order; never less than 0.
        ''' </summary>
        Public Function GetRequestedRemainingTotal() As Decimal
            Dim remaining As Decimal = GrandTotal
            For Each p As OrderPayment In _Payments
                If p.PaymentType = Interfaces.PaymentRecordType.Received AndAlso p.PaymentMethod = Interfaces.PaymentMethod.GiftCertificate Then
                    remaining -= p.Amount
                End If
            Next
            Return Math.Max(0D, remaining)
        End Function

        ''' <summary>
        ''' Reads the checkout fields of the order from bvc_Order, its payments from
        ''' bvc_OrderPayment, and makes its packages.
        ''' </summary>
        Friend Sub LoadCheckout()
            Dim row As DataRow = Db.GetRow("SELECT UserID, UserName, ShipFirstName, ShipMiddleInitial, ShipLastName, ShipCompanyName, ShipPhoneNumber, ShipFaxNumber, ShipWebSiteURL, " & _
                "BillFirstName, BillMiddleInitial, BillLastName, BillCompanyName, BillStreetLine1, BillStreetLine2, BillCity, BillStateName, BillStateCode, BillPostalCode, " & _
                "BillCountryName, BillCountryCode, BillPhoneNumber, BillFaxNumber, BillWebSiteURL FROM bvc_Order WHERE ID = @p0", ID)
            If row IsNot Nothing Then
                UserID = CInt(row("UserID"))
                UserName = CStr(row("UserName"))
                With ShippingAddress
                    .FirstName = CStr(row("ShipFirstName"))
                    .MiddleInitial = CStr(row("ShipMiddleInitial"))
                    .LastName = CStr(row("ShipLastName"))
                    .CompanyName = CStr(row("ShipCompanyName"))
                    .PhoneNumber = CStr(row("ShipPhoneNumber"))
                    .FaxNumber = CStr(row("ShipFaxNumber"))
                    .WebSiteURL = CStr(row("ShipWebSiteURL"))
                End With
                With _BillingAddress
                    .FirstName = CStr(row("BillFirstName"))
                    .MiddleInitial = CStr(row("BillMiddleInitial"))
                    .LastName = CStr(row("BillLastName"))
                    .CompanyName = CStr(row("BillCompanyName"))
                    .StreetLine1 = CStr(row("BillStreetLine1"))
                    .StreetLine2 = CStr(row("BillStreetLine2"))
                    .City = CStr(row("BillCity"))
                    .StateName = CStr(row("BillStateName"))
                    .StateCode = CInt(row("BillStateCode"))
                    .PostalCode = CStr(row("BillPostalCode"))
                    .CountryName = CStr(row("BillCountryName"))
                    .CountryCode = CStr(row("BillCountryCode"))
                    .PhoneNumber = CStr(row("BillPhoneNumber"))
                    .FaxNumber = CStr(row("BillFaxNumber"))
                    .WebSiteURL = CStr(row("BillWebSiteURL"))
                End With
            End If
            LoadPayments()
            GeneratePackages()
        End Sub

        ''' <summary>
        ''' Reads the order's payments again from bvc_OrderPayment.
        ''' </summary>
        Friend Sub LoadPayments()
            Dim list As New System.Collections.Generic.List(Of OrderPayment)
            For Each r As DataRow In Db.GetTable("SELECT " & OrderServices.OrderPayments.Columns & " FROM bvc_OrderPayment WHERE OrderID = @p0 ORDER BY ID", ID).Rows
                list.Add(OrderServices.OrderPayments.FromRow(r))
            Next
            _Payments = list.ToArray()
        End Sub

        ''' <summary>
        ''' Stores the order's customer and its billing and shipping addresses in bvc_Order.
        ''' </summary>
        Friend Sub SaveCheckout()
            Dim s As Contacts.Address = ShippingAddress
            If s Is Nothing Then s = New Contacts.Address
            Dim b As Contacts.Address = _BillingAddress
            If b Is Nothing Then b = New Contacts.Address
            Db.Execute("UPDATE bvc_Order SET UserID = @p0, UserName = @p1, " & _
                "ShipFirstName = @p2, ShipMiddleInitial = @p3, ShipLastName = @p4, ShipCompanyName = @p5, ShipStreetLine1 = @p6, ShipStreetLine2 = @p7, ShipCity = @p8, ShipStateName = @p9, ShipStateCode = @p10, " & _
                "ShipPostalCode = @p11, ShipCountryName = @p12, ShipCountryCode = @p13, ShipPhoneNumber = @p14, ShipFaxNumber = @p15, ShipWebSiteURL = @p16, " & _
                "BillFirstName = @p17, BillMiddleInitial = @p18, BillLastName = @p19, BillCompanyName = @p20, BillStreetLine1 = @p21, BillStreetLine2 = @p22, BillCity = @p23, BillStateName = @p24, BillStateCode = @p25, " & _
                "BillPostalCode = @p26, BillCountryName = @p27, BillCountryCode = @p28, BillPhoneNumber = @p29, BillFaxNumber = @p30, BillWebSiteURL = @p31, LastUpdated = @p32 WHERE ID = @p33", _
                UserID, UserName & "", _
                s.FirstName & "", s.MiddleInitial & "", s.LastName & "", s.CompanyName & "", s.StreetLine1 & "", s.StreetLine2 & "", s.City & "", s.StateName & "", s.StateCode, _
                s.PostalCode & "", s.CountryName & "", s.CountryCode & "", s.PhoneNumber & "", s.FaxNumber & "", s.WebSiteURL & "", _
                b.FirstName & "", b.MiddleInitial & "", b.LastName & "", b.CompanyName & "", b.StreetLine1 & "", b.StreetLine2 & "", b.City & "", b.StateName & "", b.StateCode, _
                b.PostalCode & "", b.CountryName & "", b.CountryCode & "", b.PhoneNumber & "", b.FaxNumber & "", b.WebSiteURL & "", DateTime.Now, ID)
        End Sub

    End Class

End Namespace
