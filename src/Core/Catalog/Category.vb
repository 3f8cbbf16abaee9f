Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' Where a category takes its products from: the products linked to it by hand, or those of
    ''' its manufacturer, vendor or product type, those in its price range, or the newest ones.
    ''' </summary>
    Public Enum CategorySourceType
        Manual = 0
        Manufacturer = 1
        Vendor = 2
        ProductType = 3
        PriceRange = 4
        Latest = 5
    End Enum

    ''' <summary>
    ''' How a category shows its products: a grid of single displays, a list, or a list of detail
    ''' displays. Single and Detail are the names the store page uses for Grid and DetailList.
    ''' </summary>
    Public Enum CategoryDisplayType
        Grid = 0
        [Single] = 0
        List = 1
        DetailList = 2
        Detail = 2
    End Enum

    ''' <summary>
    ''' The order of a product listing. Unknown_NotSet (and any value not listed) leaves the
    ''' listing's own order; UserDefined is the order staff gave the products in the category.
    ''' </summary>
    Public Enum CategorySortOrder
        Unknown_NotSet = 0
        UserDefined = 1
        ProductName = 2
        ProductPriceAscending = 3
        ProductPriceDescending = 4
    End Enum

    ''' <summary>
    ''' A category of the catalog (bvc_Category). ParentID 0 puts it at the top level.
    ''' </summary>
    Public Class Category
        Public Property ID As Integer
        Public Property ParentID As Integer
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property MetaTitle As String = ""
        Public Property MetaKeywords As String = ""
        Public Property MetaDescription As String = ""
        Public Property ImageURL As String = ""
        Public Property BannerImageURL As String = ""
        Public Property MenuOffImageURL As String = ""
        Public Property MenuOnImageURL As String = ""
        Public Property SourceType As CategorySourceType = CategorySourceType.Manual
        Public Property DisplayType As CategoryDisplayType = CategoryDisplayType.Grid
        ''' <summary>The price range of a PriceRange category (site prices, bounds included).</summary>
        Public Property PriceRangeLow As Decimal
        Public Property PriceRangeHigh As Decimal
        ''' <summary>The manufacturer of a Manufacturer category.</summary>
        Public Property ManufacturerID As Integer
        ''' <summary>The vendor of a Vendor category.</summary>
        Public Property VendorID As Integer
        ''' <summary>The product type of a ProductType category.</summary>
        Public Property TypeID As Integer
        Public Property GridColumns As Integer = 3
        Public Property GridRows As Integer = 3
        Public Property ListSize As Integer = 10
        Public Property DetailListSize As Integer = 5
        ''' <summary>How many of the newest products a Latest category shows.</summary>
        Public Property LatestProductCount As Integer = 10
        Public Property ShowDescription As Boolean = True
        Public Property ShowTitle As Boolean = True
        ''' <summary>When set, links to the category go to CustomPageURL instead of category.aspx.</summary>
        Public Property CustomPageOn As Boolean
        Public Property CustomPageURL As String = ""
        Public Property CustomPageOpenInNewWindow As Boolean
        Public Property ShowInTopMenu As Boolean = True
        Public Property Hidden As Boolean
        Public Property SortOrder As Integer

        ''' <summary>
        ''' Products per row on the category page: GridColumns for a grid, 1 for the lists.
        ''' </summary>
        Public ReadOnly Property DisplayColumns As Integer
            Get
                If DisplayType = CategoryDisplayType.Grid Then Return Math.Max(GridColumns, 1)
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Products per page on the category page: GridColumns x GridRows for a grid, ListSize for
        ''' a list, DetailListSize for a detail list (at least 1).
        ''' </summary>
        Public ReadOnly Property PageSize As Integer
            Get
                Select Case DisplayType
                    Case CategoryDisplayType.List
                        Return Math.Max(ListSize, 1)
                    Case CategoryDisplayType.DetailList
                        Return Math.Max(DetailListSize, 1)
                    Case Else
                        Return Math.Max(GridColumns * GridRows, 1)
                End Select
            End Get
        End Property
    End Class

End Namespace
