Namespace TorriTra.IXNOTRO.Core.Discounting

    ''' <summary>
    ''' What a sale covers: every product, the products named in it, or the products of the
    ''' categories named in it. StoreWide and StoreWideSale are the same.
    ''' </summary>
    Public Enum SaleType
        StoreWide = 0
        StoreWideSale = 0
        Product = 1
        Category = 2
    End Enum

    ''' <summary>
    ''' How a sale or pricing level sets a product's price from its Amount: Percent takes that
    ''' percent off the list price, Amount that percent off the site price, AmountOff that sum off
    ''' the site price, AdjustPrice sets the price that percent above the site cost, AdjustCost
    ''' that sum above the site cost. The group names are the ones the sale editor uses: the
    ''' percentage ones are percent types, the amount ones currency types.
    ''' </summary>
    Public Enum SaleDiscountType
        Percent = 0
        CategoryGroupDiscountPercentage = 0
        Amount = 1
        ProductGroupDiscountPercentage = 1
        AmountOff = 2
        ProductGroupDiscountAmount = 2
        AdjustPrice = 3
        AdjustCost = 4
        CategoryGroupDiscountAmount = 4
    End Enum

    ''' <summary>
    ''' A sale (bvc_Sale): from StartDate to EndDate the products it covers sell at the price its
    ''' DiscountType and Amount give, never below their site cost unless AllowSaleBelowCost.
    ''' </summary>
    Public Class Sale
        Public Property ID As Integer
        Public Property SaleType As SaleType = SaleType.StoreWide
        Public Property DiscountType As SaleDiscountType = SaleDiscountType.Amount
        Public Property Amount As Decimal
        Public Property AllowSaleBelowCost As Boolean
        Public Property StartDate As DateTime = DateTime.Now
        Public Property EndDate As DateTime = DateTime.Now
        ''' <summary>The products a product sale names; filled by Load.</summary>
        Public Property Products As SaleProduct() = New SaleProduct() {}
        ''' <summary>The categories (ID and Name) a category sale names; filled by Load.</summary>
        Public Property Categories As Catalog.Category() = New Catalog.Category() {}

        ''' <summary>
        ''' Fills this sale from the stored sale with the ID, its products and categories
        ''' included; False, leaving it as it was, when there is none.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim s As Sale = DiscountingServices.Sales.GetSale(id)
            If s Is Nothing Then Return False
            Me.ID = s.ID
            Me.SaleType = s.SaleType
            Me.DiscountType = s.DiscountType
            Me.Amount = s.Amount
            Me.AllowSaleBelowCost = s.AllowSaleBelowCost
            Me.StartDate = s.StartDate
            Me.EndDate = s.EndDate
            Me.Products = s.Products
            Me.Categories = s.Categories
            Return True
        End Function

        ''' <summary>
        ''' Saves this sale's values (Sales.Update).
        ''' </summary>
        Public Function Update() As Boolean
            Return DiscountingServices.Sales.Update(Me)
        End Function

        ''' <summary>
        ''' The price of the product under this sale.
        ''' </summary>
        Friend Function PriceFor(ByVal p As Catalog.Product) As Decimal
            Dim price As Decimal = PriceAdjuster.Price(DiscountType, Amount, p)
            If Not AllowSaleBelowCost AndAlso price < p.SiteCost Then price = p.SiteCost
            Return price
        End Function
    End Class

    ''' <summary>
    ''' A product a sale names: its ID and name.
    ''' </summary>
    Public Class SaleProduct
        Public Property ID As String = ""
        Public Property Name As String = ""
    End Class

    ''' <summary>
    ''' One of the store's ten pricing levels (bvc_PricingLevel, ID 1 to 10): a shopper whose
    ''' account has PricingLevel N pays the price that level N's PricingType and Amount give.
    ''' </summary>
    Public Class PricingLevel
        Public Property ID As Integer
        Public Property PricingType As SaleDiscountType = SaleDiscountType.Amount
        Public Property Amount As Decimal
    End Class

    ''' <summary>
    ''' The price a SaleDiscountType and amount give a product, rounded to cents and never below
    ''' zero.
    ''' </summary>
    Friend Class PriceAdjuster

        Friend Shared Function Price(ByVal discountType As SaleDiscountType, ByVal amount As Decimal, ByVal p As Catalog.Product) As Decimal
            Dim result As Decimal = p.SitePrice
            Select Case discountType
                Case SaleDiscountType.Percent
                    result = p.ListPrice - (p.ListPrice * amount / 100D)
                Case SaleDiscountType.Amount
                    result = p.SitePrice - (p.SitePrice * amount / 100D)
                Case SaleDiscountType.AmountOff
                    result = p.SitePrice - amount
                Case SaleDiscountType.AdjustPrice
                    result = p.SiteCost + (p.SiteCost * amount / 100D)
                Case SaleDiscountType.AdjustCost
                    result = p.SiteCost + amount
            End Select
            If result < 0 Then result = 0
            Return Math.Round(result, 2)
        End Function

    End Class

End Namespace
