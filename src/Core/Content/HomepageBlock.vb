Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' What a home page block shows. Pages spell several members more than one way; each spelling
    ''' has the value of the member it names (the admin lists post these numbers). The HTML rotator
    ''' is 1: the category page admin creates its starter item for BlockType = 1.
    ''' </summary>
    Public Enum HomepageBlockType
        None = 0
        ''' <summary>One of the items' HTML, picked at random on each request.</summary>
        CustomHtml = 1
        HtmlRotator = 1
        Html = 1
        ''' <summary>A grid of the category items; BlockContent holds the columns per row.</summary>
        AllCategories = 2
        CategoryGrid = 2
        ContentMultiX = 2
        ChildCategories = 2
        ''' <summary>A sign-up form for the mailing list whose ID is in BlockContent.</summary>
        MailingListSignupForm = 3
        MailingListSignup = 3
        NewsLetterTextbox = 3
        ''' <summary>A grid of the product items; BlockContent holds the columns per row.</summary>
        LastViewedProducts = 4
        ProductGrid = 4
        BestSellersMultiple = 4
        ''' <summary>One of the category items, picked at random.</summary>
        RandomCategory = 5
        CategoryRotator = 5
        RotatingCategory = 5
        Category = 5
        ''' <summary>One of the product items, picked at random.</summary>
        RandomProduct = 6
        ProductRotator = 6
        RotatingProduct = 6
        Product = 6
        SearchBox = 7
        ''' <summary>The whole tree of visible categories.</summary>
        VerticalCategoryMenu = 8
        CategoryList = 8
        ''' <summary>The current category among its siblings, with its children.</summary>
        VerticalCategoryMenu2 = 9
        CategoryList2 = 9
        RelatedProductsMultiple = 10
        SpecialPromotions = 11
    End Enum

    ''' <summary>
    ''' One block of a home page column (bvc_HomepageBlock), with its items in order.
    ''' </summary>
    Public Class HomepageBlock
        Public Property ID As Integer
        Public Property ColumnNumber As Integer
        Public Property BlockType As HomepageBlockType
        ''' <summary>The block's setting: columns per row for grids, the list ID for sign-up forms.</summary>
        Public Property BlockContent As String = ""
        Public Property SortOrder As Integer
        Public Property Items As HomepageBlockItem() = New HomepageBlockItem() {}
    End Class

    ''' <summary>
    ''' One entry of a block (bvc_HomepageBlockItem): HTML, a category ID or a product ID as text.
    ''' </summary>
    Public Class HomepageBlockItem
        Public Property ID As Integer
        Public Property BlockID As Integer
        Public Property ItemContent As String = ""
        Public Property SortOrder As Integer
    End Class

End Namespace
