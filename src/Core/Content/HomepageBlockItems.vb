Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The items of the content blocks (bvc_HomepageBlockItem), kept in SortOrder within their
    ''' block.
    ''' </summary>
    Public Class HomepageBlockItems

        ''' <summary>
        ''' One item, or Nothing when there is no item with that ID.
        ''' </summary>
        Public Shared Function GetByID(ByVal id As String) As HomepageBlockItem
            Dim r As DataRow = Db.GetRow("SELECT ID, BlockID, ItemContent, SortOrder FROM bvc_HomepageBlockItem WHERE ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Return ReadItem(r)
        End Function

        ''' <summary>
        ''' The items of one block in their sort order.
        ''' </summary>
        Public Shared Function GetForBlock(ByVal blockID As String) As HomepageBlockItem()
            Dim items As New ArrayList
            For Each r As DataRow In Db.GetTable("SELECT ID, BlockID, ItemContent, SortOrder FROM bvc_HomepageBlockItem WHERE BlockID = @p0 ORDER BY SortOrder, ID", blockID).Rows
                items.Add(ReadItem(r))
            Next
            Return CType(items.ToArray(GetType(HomepageBlockItem)), HomepageBlockItem())
        End Function

        ''' <summary>
        ''' Saves a new item at the end of its block (BlockID); fills in its ID and SortOrder.
        ''' </summary>
        Public Shared Function CreateNew(ByVal b As HomepageBlockItem) As Boolean
            Return HomepageBlocks.AddItemToBlock(b, b.BlockID)
        End Function

        ''' <summary>
        ''' Swaps the item with the one above it in the block. False, and nothing changes, when it is
        ''' already first or is not in that block.
        ''' </summary>
        Public Shared Function MoveUp(ByVal itemID As String, ByVal blockID As Integer) As Boolean
            Return Move(itemID, blockID, -1)
        End Function

        ''' <summary>
        ''' Swaps the item with the one below it in the block. False, and nothing changes, when it is
        ''' already last or is not in that block.
        ''' </summary>
        Public Shared Function MoveDown(ByVal itemID As String, ByVal blockID As Integer) As Boolean
            Return Move(itemID, blockID, 1)
        End Function

        ' Swaps the item with its neighbour at the offset and numbers the block's items 1, 2, ...
        ' in their new order.
        Private Shared Function Move(ByVal itemID As String, ByVal blockID As Integer, ByVal offset As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT ID FROM bvc_HomepageBlockItem WHERE BlockID = @p0 ORDER BY SortOrder, ID", blockID)
            Return CatalogServices.Categories.SwapInOrder(dt, itemID, offset, "UPDATE bvc_HomepageBlockItem SET SortOrder = @p0 WHERE ID = @p1")
        End Function

        ''' <summary>
        ''' Saves the item's block, content and sort order; False when there is no item with its ID.
        ''' </summary>
        Public Shared Function Update(ByVal b As HomepageBlockItem) As Boolean
            Return Db.Execute("UPDATE bvc_HomepageBlockItem SET BlockID = @p0, ItemContent = @p1, SortOrder = @p2 WHERE ID = @p3", b.BlockID, b.ItemContent & "", b.SortOrder, b.ID) > 0
        End Function

        ''' <summary>
        ''' Removes an item; False when there was no item with that ID.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_HomepageBlockItem WHERE ID = @p0", id) > 0
        End Function

        Friend Shared Function ReadItem(ByVal r As DataRow) As HomepageBlockItem
            Dim i As New HomepageBlockItem
            i.ID = CInt(r("ID"))
            i.BlockID = CInt(r("BlockID"))
            i.ItemContent = r("ItemContent") & ""
            i.SortOrder = CInt(r("SortOrder"))
            Return i
        End Function

    End Class

End Namespace
