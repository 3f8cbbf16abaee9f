Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' The order's lines, coupons and totals. The cart pipeline prices the lines and works out the
    ''' discounts; Calculate adds it all up with shipping, handling and the tax of the ship-to
    ''' address.
    ''' </summary>
    Partial Public Class Order

        Private _Items As OrderItem() = Nothing
        Private _OrderDiscountsTotal As Decimal = 0
        Private _ShippingDiscountsTotal As Decimal = 0
        Private _TaxTotal As Decimal = 0
        ' ShippingTotal is the charge after shipping discounts; _ShippingBase is the charge before
        ' them, as long as ShippingTotal and ShippingMethodID are still what Calculate or LoadTotals
        ' left (_ShippingNet, _ShippingNetMethodID). A value set there since is a new charge.
        Private _ShippingBase As Decimal = 0
        Private _ShippingNet As Decimal = 0
        Private _ShippingNetMethodID As Integer = 0

        ''' <summary>The affiliate (bvc_Affiliate.ID) credited with the order; 0 for none.</summary>
        Public Property AffiliateID As Integer

        ''' <summary>
        ''' The order's lines (bvc_LineItem), oldest first; read once, then the same objects are
        ''' kept, so that changes to them are stored by SaveOrder. Settable so that an order sent
        ''' to the web services carries its lines.
        ''' </summary>
        Public Property Items() As OrderItem()
            Get
                If _Items Is Nothing Then _Items = OrderServices.LoadLineItems(_ID)
                Return _Items
            End Get
            Set(ByVal value As OrderItem())
                _Items = value
            End Set
        End Property

        ''' <summary>
        ''' The coupon codes on the order (bvc_OrderCoupon), upper-case, in the order they were
        ''' added. Read each time, so codes added by AddCouponToOrder show at once.
        ''' </summary>
        Public ReadOnly Property Coupons() As String()
            Get
                Dim list As New ArrayList
                If _ID > 0 Then
                    For Each r As DataRow In Db.GetTable("SELECT CouponCode FROM bvc_OrderCoupon WHERE OrderID = @p0 ORDER BY ID", _ID).Rows
                        list.Add(r("CouponCode") & "")
                    Next
                End If
                Return CType(list.ToArray(GetType(String)), String())
            End Get
        End Property

        ''' <summary>
        ''' What the order discounts take off the lines' total; SubTotal is after them. The cart
        ''' pipeline works it out; Calculate keeps it.
        ''' </summary>
        Public Property OrderDiscountsTotal() As Decimal
            Get
                Return _OrderDiscountsTotal
            End Get
            Set(ByVal value As Decimal)
                _OrderDiscountsTotal = value
            End Set
        End Property

        ''' <summary>
        ''' What the shipping discounts take off the shipping charge; ShippingTotal is after them.
        ''' The cart pipeline works it out, and Calculate does when a new shipping charge was set.
        ''' </summary>
        Public Property ShippingDiscountsTotal() As Decimal
            Get
                Return _ShippingDiscountsTotal
            End Get
            Set(ByVal value As Decimal)
                _ShippingDiscountsTotal = value
            End Set
        End Property

        ''' <summary>
        ''' The tax on the lines (their LineTaxTotal) and, with ChargeTaxOnShipping, on shipping.
        ''' </summary>
        Public Property TaxTotal() As Decimal
            Get
                Return _TaxTotal
            End Get
            Set(ByVal value As Decimal)
                _TaxTotal = value
            End Set
        End Property

        ''' <summary>
        ''' The charge for gift wrapping. The store has no gift-wrap price, so this is 0.
        ''' </summary>
        Public ReadOnly Property GiftWrapCharge() As Decimal
            Get
                Return 0D
            End Get
        End Property

        ''' <summary>
        ''' What the customer pays: SubTotal, ShippingTotal, HandlingFee, TaxTotal and GiftWrapCharge.
        ''' </summary>
        Public ReadOnly Property GrandTotal() As Decimal
            Get
                Return SubTotal + ShippingTotal + HandlingFee + TaxTotal + GiftWrapCharge
            End Get
        End Property

        ''' <summary>
        ''' Works the totals out again from the lines as they are now: each line's LineTotal
        ''' (AdjustedSitePrice times Qty), ItemCount, TotalWeight, SubTotal (less
        ''' OrderDiscountsTotal), ShippingTotal (less ShippingDiscountsTotal; worked out anew for a
        ''' newly chosen method or charge) and the tax: each taxable line on its share of the
        ''' discounted subtotal at the ship-to address's rate for its tax class, and with
        ''' ChargeTaxOnShipping the shipping at the rate for all taxable items. No tax for an
        ''' account that is tax exempt.
        ''' </summary>
        Public Sub Calculate()
            Dim linesTotal As Decimal = 0
            _ItemCount = 0
            _TotalWeight = 0
            For Each item As OrderItem In Items
                item.LineTotal = Math.Round(item.AdjustedSitePrice * item.Qty, 2)
                linesTotal += item.LineTotal
                _ItemCount += item.Qty
                If Not item.NonShipping Then _TotalWeight += item.Qty * item.Weight
            Next
            If _OrderDiscountsTotal > linesTotal Then _OrderDiscountsTotal = linesTotal
            _SubTotal = linesTotal - _OrderDiscountsTotal

            Dim shippingBase As Decimal = ShippingTotalBeforeDiscounts
            If ShippingChargeIsNew() Then _ShippingDiscountsTotal = shippingBase - DiscountingServices.Discounts.CalculateDiscountsForShipping(shippingBase, Me, ShippingMethodID)
            If _ShippingDiscountsTotal > shippingBase Then _ShippingDiscountsTotal = shippingBase
            _ShippingBase = shippingBase
            ShippingTotal = shippingBase - _ShippingDiscountsTotal
            _ShippingNet = ShippingTotal
            _ShippingNetMethodID = ShippingMethodID

            Dim share As Decimal = 1D
            If linesTotal > 0 Then share = _SubTotal / linesTotal
            Dim exempt As Boolean = UserIsTaxExempt()
            Dim countryCode As String = ""
            Dim regionID As Integer = 0
            Dim postalCode As String = ""
            If ShippingAddress IsNot Nothing Then
                countryCode = ShippingAddress.CountryCode & ""
                regionID = ShippingAddress.StateCode
                postalCode = ShippingAddress.PostalCode & ""
            End If
            Dim tax As Decimal = 0
            For Each item As OrderItem In Items
                item.LineTaxTotal = 0
                If Not exempt AndAlso Not item.TaxExempt Then
                    Dim rate As Decimal = TaxServices.TaxLookup.GetRate(countryCode, regionID, postalCode, item.TaxClass)
                    item.LineTaxTotal = Math.Round(item.LineTotal * share * rate / 100D, 2)
                End If
                tax += item.LineTaxTotal
            Next
            If WebAppSettings.ChargeTaxOnShipping AndAlso Not exempt AndAlso ShippingTotal > 0 Then
                tax += Math.Round(ShippingTotal * TaxServices.TaxLookup.GetRate(countryCode, regionID, postalCode, 0) / 100D, 2)
            End If
            _TaxTotal = tax
        End Sub

        ''' <summary>
        ''' Whether the account that owns the order is tax exempt.
        ''' </summary>
        Private Function UserIsTaxExempt() As Boolean
            If UserID <= 0 Then Return False
            Dim exempt As Object = Db.Scalar("SELECT TaxExempt FROM bvc_User WHERE ID = @p0", UserID)
            Return exempt IsNot Nothing AndAlso CInt(exempt) = 1
        End Function

        ''' <summary>
        ''' True when a shipping method or charge was set on the order since Calculate or Load.
        ''' </summary>
        Private Function ShippingChargeIsNew() As Boolean
            Return ShippingTotal <> _ShippingNet OrElse ShippingMethodID <> _ShippingNetMethodID
        End Function

        ''' <summary>
        ''' The shipping charge before shipping discounts, as SaveOrder stores it.
        ''' </summary>
        Friend ReadOnly Property ShippingTotalBeforeDiscounts() As Decimal
            Get
                If ShippingChargeIsNew() Then Return ShippingTotal
                Return _ShippingBase
            End Get
        End Property

        ''' <summary>
        ''' Reads the stored totals after Load: bvc_Order's AffiliateID, OrderDiscountsTotal (taken
        ''' off the lines' SubTotal), ShippingDiscountsTotal (its ShippingTotal holds the charge
        ''' before them) and TaxTotal.
        ''' </summary>
        Friend Sub LoadTotals()
            Dim r As DataRow = Db.GetRow("SELECT AffiliateID, OrderDiscountsTotal, ShippingDiscountsTotal, TaxTotal FROM bvc_Order WHERE ID = @p0", _ID)
            If r Is Nothing Then Exit Sub
            AffiliateID = CInt(r("AffiliateID"))
            _OrderDiscountsTotal = CDec(r("OrderDiscountsTotal"))
            _SubTotal -= _OrderDiscountsTotal
            _ShippingDiscountsTotal = CDec(r("ShippingDiscountsTotal"))
            _ShippingBase = ShippingTotal
            ShippingTotal = Math.Max(0D, _ShippingBase - _ShippingDiscountsTotal)
            _ShippingNet = ShippingTotal
            _ShippingNetMethodID = ShippingMethodID
            _TaxTotal = CDec(r("TaxTotal"))
        End Sub

        ''' <summary>
        ''' Drops the packages that nothing ships in any more, after lines were removed: the
        ''' packages are made again from the lines that are left.
        ''' </summary>
        Public Sub CleanUnusedPackages()
            GeneratePackages()
        End Sub

        ''' <summary>
        ''' Takes the shipping method off the order (not stored): no method, no charges.
        ''' </summary>
        Friend Sub ClearShipping()
            ShippingMethodID = 0
            ShippingMethodName = ""
            ShippingTotal = 0
            HandlingFee = 0
            _ShippingBase = 0
            _ShippingNet = 0
            _ShippingNetMethodID = 0
            _ShippingDiscountsTotal = 0
        End Sub

    End Class

End Namespace
