Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' One line of an order or cart (bvc_LineItem): a product, the choices made for it (its
    ''' inventory key and the description they give), its quantity and its prices.
    ''' </summary>
    Partial Public Class OrderItem
        Public Property ID As Integer
        Public Property OrderID As Integer
        Public Property ProductID As String = ""
        Public Property DisplayName As String = ""
        ''' <summary>The choices made, as HTML lines each starting with &lt;br&gt;.</summary>
        Public Property DisplayDescription As String = ""
        ''' <summary>The product's inventory key for the items chosen; "0" when none.</summary>
        Public Property InventoryKey As String = ""
        Public Property Qty As Integer
        ''' <summary>The product's price when the line was added, before choice adjustments.</summary>
        Public Property OriginalBasePrice As Decimal
        ''' <summary>The unit price with the choices' price adjustments.</summary>
        Public Property SitePrice As Decimal
        ''' <summary>The unit price charged once the cart's adjustments (volume prices) are made.</summary>
        Public Property AdjustedSitePrice As Decimal
        Public Property SiteCost As Decimal
        Public Property LineTotal As Decimal
        Public Property LineTaxTotal As Decimal
        Public Property ShippingCost As Decimal
        Public Property Weight As Decimal
        Public Property Length As Decimal
        Public Property Width As Decimal
        Public Property Height As Decimal
        Public Property ShipSeparately As Boolean
        Public Property NonShipping As Boolean
        ''' <summary>Who ships the line: the store, the product's vendor or its manufacturer.</summary>
        Public Property DropShipMode As Catalog.ProductDropShipMode = Catalog.ProductDropShipMode.Store
        ''' <summary>The address the line ships from: the vendor's or manufacturer's ID, or the store's.</summary>
        Public Property DropShipAddressID As Integer
        Public Property TaxClass As Integer
        Public Property TaxExempt As Boolean
        Public Property MinimumQty As Integer
        ''' <summary>The product's small image as an absolute URL; "" when it has none.</summary>
        Public Property ImageURL As String = ""
        Public Property GiftWrap As Boolean
        Public Property GiftWrapMessage As String = ""
        Public Property GiftWrapAllowed As Boolean
        ''' <summary>
        ''' Name and value pairs that travel with the line (the product's hidden properties, the
        ''' variant's SKU under BVDISPLAYSKU).
        ''' </summary>
        Public Property ExtraInformation As New OrderItemExtraInformation

    End Class

    ''' <summary>
    ''' The extra information of an order line: a table of name and value pairs.
    ''' </summary>
    Public Class OrderItemExtraInformation

        Private _Dictionary As New ExtraInformationDictionaryDataTable

        Public ReadOnly Property ExtraInformationDictionary() As ExtraInformationDictionaryDataTable
            Get
                Return _Dictionary
            End Get
        End Property

        ''' <summary>
        ''' The pairs as XML: &lt;ExtraInformation&gt;&lt;Item Key="..." Value="..."/&gt;...
        ''' </summary>
        Friend Function ToXml() As String
            Dim doc As New System.Xml.XmlDocument
            Dim root As System.Xml.XmlElement = doc.CreateElement("ExtraInformation")
            doc.AppendChild(root)
            For Each r As DataRow In _Dictionary.Rows
                Dim item As System.Xml.XmlElement = doc.CreateElement("Item")
                item.SetAttribute("Key", r("Key") & "")
                item.SetAttribute("Value", r("Value") & "")
                root.AppendChild(item)
            Next
            Return doc.OuterXml
        End Function

    End Class

    ''' <summary>
    ''' Name and value pairs, columns Key and Value.
    ''' </summary>
    Public Class ExtraInformationDictionaryDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("ExtraInformationDictionary")
            Columns.Add("Key", GetType(String))
            Columns.Add("Value", GetType(String))
        End Sub

        Public Function AddExtraInformationDictionaryRow(ByVal key As String, ByVal value As String) As DataRow
            Dim r As DataRow = NewRow()
            r("Key") = key & ""
            r("Value") = value & ""
            Rows.Add(r)
            Return r
        End Function

    End Class

End Namespace
