Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' The items of product choices (bvc_ProductChoiceItem), in their order within the choice.
    ''' </summary>
    Public Class ProductChoicesItems

        Private Const Columns As String = "ID, ChoiceID, DisplayText, DisplayValue, PriceAdjustment, CostAdjustment, WeightAdjustment, ShippingCostAdjustment, ImageURL, Selected, NullItem, SortOrder"

        ''' <summary>
        ''' The item, or Nothing when there is no item with that ID.
        ''' </summary>
        Public Shared Function GetProductChoiceItem(ByVal id As Integer) As ProductChoiceItem
            Dim r As DataRow = Db.GetRow("SELECT " & Columns & " FROM bvc_ProductChoiceItem WHERE ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Return FromRow(r)
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As ProductChoiceItem
            Dim pci As New ProductChoiceItem
            pci.ID = CInt(r("ID"))
            pci.ChoiceID = CInt(r("ChoiceID"))
            pci.DisplayText = r("DisplayText") & ""
            pci.DisplayValue = r("DisplayValue") & ""
            pci.PriceAdjustment = CDec(r("PriceAdjustment"))
            pci.CostAdjustment = CDec(r("CostAdjustment"))
            pci.WeightAdjustment = CDec(r("WeightAdjustment"))
            pci.ShippingCostAdjustment = CDec(r("ShippingCostAdjustment"))
            pci.ImageURL = r("ImageURL") & ""
            pci.Selected = (CInt(r("Selected")) = 1)
            pci.NullItem = (CInt(r("NullItem")) = 1)
            pci.SortOrder = CInt(r("SortOrder"))
            Return pci
        End Function

        ''' <summary>
        ''' Stores pci as a new item, last in its choice, and sets its ID and SortOrder.
        ''' </summary>
        Public Shared Function CreateNew(ByRef pci As ProductChoiceItem) As Boolean
            If pci Is Nothing Then Return False
            Try
                pci.SortOrder = CInt(Db.Scalar("SELECT COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_ProductChoiceItem WHERE ChoiceID = @p0", pci.ChoiceID))
                pci.ID = Db.Insert("INSERT INTO bvc_ProductChoiceItem (ChoiceID, DisplayText, DisplayValue, PriceAdjustment, CostAdjustment, WeightAdjustment, ShippingCostAdjustment, ImageURL, Selected, NullItem, SortOrder) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", _
                    pci.ChoiceID, pci.DisplayText & "", pci.DisplayValue & "", pci.PriceAdjustment, pci.CostAdjustment, pci.WeightAdjustment, pci.ShippingCostAdjustment, pci.ImageURL & "", If(pci.Selected, 1, 0), If(pci.NullItem, 1, 0), pci.SortOrder)
                Return pci.ID > 0
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Saves the item's fields. False when no item has its ID.
        ''' </summary>
        Public Shared Function Update(ByRef pci As ProductChoiceItem) As Boolean
            If pci Is Nothing Then Return False
            If CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductChoiceItem WHERE ID = @p0", pci.ID)) = 0 Then Return False
            Db.Execute("UPDATE bvc_ProductChoiceItem SET ChoiceID = @p0, DisplayText = @p1, DisplayValue = @p2, PriceAdjustment = @p3, CostAdjustment = @p4, WeightAdjustment = @p5, ShippingCostAdjustment = @p6, ImageURL = @p7, Selected = @p8, NullItem = @p9, SortOrder = @p10 WHERE ID = @p11", _
                pci.ChoiceID, pci.DisplayText & "", pci.DisplayValue & "", pci.PriceAdjustment, pci.CostAdjustment, pci.WeightAdjustment, pci.ShippingCostAdjustment, pci.ImageURL & "", If(pci.Selected, 1, 0), If(pci.NullItem, 1, 0), pci.SortOrder, pci.ID)
            Return True
        End Function

        ''' <summary>
        ''' Deletes the item. False when there was no such item.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_ProductChoiceItem WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' The choice's items in their order (an empty array when it has none).
        ''' </summary>
        Public Shared Function GetItemsForChoice(ByVal ChoiceID As String) As ProductChoiceItem()
            Dim dt As DataTable = ItemTable(ChoiceID)
            Dim result(dt.Rows.Count - 1) As ProductChoiceItem
            For i As Integer = 0 To dt.Rows.Count - 1
                result(i) = FromRow(dt.Rows(i))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The choice's items in their order. Columns: ID, ChoiceID, DisplayText, DisplayValue,
        ''' PriceAdjustment, CostAdjustment, WeightAdjustment, ShippingCostAdjustment, ImageURL,
        ''' Selected, NullItem (flags 1/0), SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetItemsForChoiceAsDataTable(ByVal choiceID As String) As DataTable
            Return Db.InDataSet(ItemTable(choiceID))
        End Function

        Private Shared Function ItemTable(ByVal choiceID As String) As DataTable
            Dim id As Integer = 0
            Integer.TryParse(choiceID & "", id)
            Return Db.GetTable("SELECT " & Columns & " FROM bvc_ProductChoiceItem WHERE ChoiceID = @p0 ORDER BY SortOrder, ID", id)
        End Function

        ''' <summary>
        ''' Moves the item one place up in the choice. False when it is first already or not in
        ''' the choice.
        ''' </summary>
        Public Shared Function MoveUp(ByVal id As String, ByVal choiceID As Integer) As Boolean
            Return MoveItem(id, choiceID, -1)
        End Function

        ''' <summary>
        ''' Moves the item one place down in the choice. False when it is last already or not in
        ''' the choice.
        ''' </summary>
        Public Shared Function MoveDown(ByVal id As String, ByVal choiceID As Integer) As Boolean
            Return MoveItem(id, choiceID, 1)
        End Function

        Private Shared Function MoveItem(ByVal id As String, ByVal choiceID As Integer, ByVal direction As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT ID FROM bvc_ProductChoiceItem WHERE ChoiceID = @p0 ORDER BY SortOrder, ID", choiceID)
            Return Categories.SwapInOrder(dt, id, direction, "UPDATE bvc_ProductChoiceItem SET SortOrder = @p0 WHERE ID = @p1")
        End Function

    End Class

End Namespace
