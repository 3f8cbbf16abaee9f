Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' The kind of value a product property holds. The admin product page and the store page name
    ''' each kind differently; both names have the same value.
    ''' </summary>
    Public Enum ProductPropertyType
        ''' <summary>Text (a multi-line box on the admin page).</summary>
        MemoBox = 1
        ShortText = 1
        ''' <summary>An amount, shown in the property's culture.</summary>
        CurrencyBox = 2
        Currency = 2
        ''' <summary>A date, stored as an en-US short date.</summary>
        DateBox = 3
        DateTime = 3
        ''' <summary>One of the property's choices, stored as the choice's ID.</summary>
        DropDown = 4
        OptionsList = 4
    End Enum

    ''' <summary>
    ''' A property that products of a product type carry (bvc_ProductProperty), such as a book's
    ''' author or a release date. Each product's value is kept per product.
    ''' </summary>
    Public Class ProductProperty
        Public Property ID As Integer
        Public Property PropertyName As String = ""
        Public Property DisplayName As String = ""
        Public Property DisplayOnSite As Boolean = True
        Public Property TypeCode As ProductPropertyType = ProductPropertyType.MemoBox
        ''' <summary>The value of products that have none stored.</summary>
        Public Property DefaultValue As String = ""
        ''' <summary>Culture name (such as en-US) that Currency values are shown in.</summary>
        Public Property CultureCode As String = "en-US"
    End Class

    ''' <summary>
    ''' A kind of product (bvc_ProductType) and, through it, the properties its products carry.
    ''' </summary>
    Public Class ProductType
        Public Property ID As Integer
        Public Property ProductTypeName As String = ""
    End Class

End Namespace
