Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The items of the content blocks (bvc_HomepageBlockItem). New items are added through
    ''' HomepageBlocks.AddItemToBlock.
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
