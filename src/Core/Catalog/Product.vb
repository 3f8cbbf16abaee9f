Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' A product of the catalog (bvc_Product); its ID is text such as a GUID or a code the store
    ''' chose. Products of type -100 are Amazon.com items.
    ''' </summary>
    Public Class Product
        Public Property ID As String = ""
        Public Property ProductName As String = ""
        Public Property ShortDescription As String = ""
        Public Property LongDescription As String = ""
        Public Property ListPrice As Decimal
        Public Property SitePrice As Decimal
        Public Property SiteCost As Decimal
        Public Property ImageFileSmall As String = ""
        Public Property ImageFileMedium As String = ""
        Public Property MetaTitle As String = ""
        Public Property MetaKeywords As String = ""
        Public Property MetaDescription As String = ""
        Public Property Status As ProductStatus = ProductStatus.Active
        Public Property ProductTypeID As Integer
        Public Property ManufacturerID As Integer
        Public Property VendorID As Integer
        Public Property TaxExempt As Boolean
        Public Property TaxClass As Integer
        Public Property ShippingWeight As Double
        Public Property ShippingLength As Double
        Public Property ShippingWidth As Double
        Public Property ShippingHeight As Double
        ''' <summary>Nothing is shipped for the product (downloads, services).</summary>
        Public Property NonShipping As Boolean
        Public Property ShipSeparately As Boolean
        Public Property ExtraShipFee As Decimal
        ''' <summary>Who ships the product: the store, its vendor or its manufacturer.</summary>
        Public Property DropShipMode As ProductDropShipMode = ProductDropShipMode.Store
        Public Property GiftWrapAllowed As Boolean = True
        Public Property MinimumQty As Integer
        ''' <summary>How the product page shows the choices' combinations.</summary>
        Public Property VariantDisplay As VariantDisplayMode = VariantDisplayMode.IndividualFields
        ''' <summary>Whether the product can be bought now, as EvaluateInventoryStatus set it.</summary>
        Public Property InventoryStatus As ProductInventoryStatus = ProductInventoryStatus.NotAvailable
        ''' <summary>The status the product takes when its stock is used up.</summary>
        Public Property InventoryNotAvailableStatus As ProductInventoryStatus = ProductInventoryStatus.NotAvailable
        ''' <summary>Stock on hand of the product as a whole.</summary>
        Public Property InventoryAvailableQty As Integer
        ''' <summary>Stock level at or below which the product counts as out of stock.</summary>
        Public Property InventoryLowStockNotice As Integer
        ''' <summary>Shown above the description while the product is back-ordered or out of stock.</summary>
        Public Property InventoryNotAvailableMessage As String = ""
        Public Property CreationDate As DateTime = DateTime.Now
        Public Property UseVolumePricing As Boolean

        ''' <summary>The product type's properties; filled by GetProductHeavy, empty otherwise.</summary>
        Public Property Properties As ProductProperty() = New ProductProperty() {}
        ''' <summary>The product's choices with their items; filled by GetProductHeavy, empty otherwise.</summary>
        Public Property Choices As ProductChoice() = New ProductChoice() {}
        ''' <summary>Stock per choice combination; filled by GetProductHeavy, empty otherwise.</summary>
        Public Property InventoryKeys As ProductInventoryKey() = New ProductInventoryKey() {}
    End Class

    ''' <summary>
    ''' Whether a product is shown and sold. NotActive and Inactive are the same.
    ''' </summary>
    Public Enum ProductStatus
        NotActive = 0
        Inactive = 0
        Active = 1
    End Enum

    ''' <summary>
    ''' Who ships a product. Store/ShipFromWebSite, Vendor/ShipFromVendor and
    ''' Manufacturer/ShipFromManufacturer are the same modes; MSDI is an Amazon.com item.
    ''' </summary>
    Public Enum ProductDropShipMode
        Store = 0
        ShipFromWebSite = 0
        Vendor = 1
        ShipFromVendor = 1
        Manufacturer = 2
        ShipFromManufacturer = 2
        MSDI = 3
    End Enum

    ''' <summary>
    ''' A product's inventory status, and the status it takes when out of stock. The codes are the
    ''' ones the inventory lists show: 0 not available, 1 available, 2 back-ordered but still for
    ''' sale, 3 back-ordered and not for sale (out of stock). Several names share a code.
    ''' </summary>
    Public Enum ProductInventoryStatus
        NotAvailable = 0
        NotAvailableNotOnSite = 0
        Available = 1
        Backorder = 2
        BackOrderAvailable = 2
        AllowBackOrder = 2
        AllowOutofStockPurchases = 2
        OutOfStock = 3
        BackOrderNotAvailable = 3
        Substitute = 4
    End Enum

    ''' <summary>
    ''' Filters of the inventory list; the first four match the ProductInventoryStatus codes.
    ''' </summary>
    Public Enum InventoryFilterType
        ShowProductsThatAreNotAvailable = 0
        ShowProductsThatAreAvailable = 1
        ShowProductsThatAreBackOrdered = 2
        ShowProductsThatAreTemporarilyUnavailable = 3
        ShowAllProducts = 4
        ShowProductsThatAreNotSetToBeUnavailable = 5
    End Enum

    ''' <summary>
    ''' What the inventory list does with the quantity typed for a product.
    ''' </summary>
    Public Enum InventoryCountingMethod
        Add = 1
        Remove = 2
        SetTo = 3
    End Enum

    ''' <summary>
    ''' How the product page lays out a product's choices: one control per choice, or a grid of
    ''' every combination by rows or by columns.
    ''' </summary>
    Public Enum VariantDisplayMode
        IndividualFields = 0
        GridByRows = 1
        GridByColumns = 2
        Automatic = 3
    End Enum

End Namespace
