Namespace TorriTra.IXNOTRO.Core.Catalog

    ''' <summary>
    ''' Stock of one combination of a product's choices (bvc_ProductInventory). InventoryKey is the
    ''' key ProductChoices.GenerateInventoryKeyForItemIDs makes from the chosen items' IDs.
    ''' </summary>
    Public Class ProductInventoryKey
        Public Property ID As Integer
        Public Property ProductID As String = ""
        Public Property InventoryKey As String = ""
        Public Property Qty As Integer
        Public Property SKU As String = ""
    End Class

End Namespace
