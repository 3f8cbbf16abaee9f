Namespace TorriTra.IXNOTRO.Core.DataTransfer

    ''' <summary>
    ''' Which kinds of store data DataTransferServices.ExportXML puts in its XML; a kind left False
    ''' is left out.
    ''' </summary>
    <Serializable()> Public Class XMLExportRequest
        Public Property ExportAffiliates As Boolean
        Public Property ExportCategories As Boolean
        Public Property ExportDiscounts As Boolean
        Public Property ExportMailingLists As Boolean
        Public Property ExportManufacturers As Boolean
        Public Property ExportOrders As Boolean
        ''' <summary>Products with their category links, own choices, inventory, images, volume discounts, related items, property values, files and reviews.</summary>
        Public Property ExportProducts As Boolean
        ''' <summary>Product types with their properties.</summary>
        Public Property ExportProductTypes As Boolean
        Public Property ExportSales As Boolean
        ''' <summary>Choices shared by several products, with their items.</summary>
        Public Property ExportSharedChoices As Boolean
        Public Property ExportSiteContent As Boolean
        Public Property ExportSiteSettings As Boolean
        Public Property ExportUsers As Boolean
        Public Property ExportVendors As Boolean
    End Class

End Namespace
