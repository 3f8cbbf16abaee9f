Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The content blocks of the store's page columns (bvc_HomepageBlock): columns 1 to 3 are the
    ''' home page, 4 the category page and 5 the product page. Blocks are kept in SortOrder within
    ''' their column.
    ''' </summary>
    Public Class HomepageBlocks

        ''' <summary>
        ''' The blocks of one home page column in their sort order, each with its items in theirs.
        ''' An empty column gives an empty array.
        ''' </summary>
        Public Shared Function GetByColumn(ByVal columnNumber As Integer) As HomepageBlock()
            Dim blocks As New ArrayList
            Dim byID As New Hashtable
            For Each r As DataRow In Db.GetTable("SELECT ID, ColumnNumber, BlockType, BlockContent, SortOrder FROM bvc_HomepageBlock WHERE ColumnNumber = @p0 ORDER BY SortOrder, ID", columnNumber).Rows
                Dim b As HomepageBlock = ReadBlock(r)
                blocks.Add(b)
                byID(b.ID) = New ArrayList
            Next
            For Each r As DataRow In Db.GetTable("SELECT i.ID, i.BlockID, i.ItemContent, i.SortOrder FROM bvc_HomepageBlockItem i INNER JOIN bvc_HomepageBlock b ON b.ID = i.BlockID WHERE b.ColumnNumber = @p0 ORDER BY i.SortOrder, i.ID", columnNumber).Rows
                Dim i As HomepageBlockItem = HomepageBlockItems.ReadItem(r)
                CType(byID(i.BlockID), ArrayList).Add(i)
            Next
            For Each b As HomepageBlock In blocks
                b.Items = CType(CType(byID(b.ID), ArrayList).ToArray(GetType(HomepageBlockItem)), HomepageBlockItem())
            Next
            Return CType(blocks.ToArray(GetType(HomepageBlock)), HomepageBlock())
        End Function

        ''' <summary>
        ''' One block with its items in their sort order, or Nothing when there is no block with that ID.
        ''' </summary>
        Public Shared Function GetByID(ByVal id As String) As HomepageBlock
            Dim r As DataRow = Db.GetRow("SELECT ID, ColumnNumber, BlockType, BlockContent, SortOrder FROM bvc_HomepageBlock WHERE ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Dim b As HomepageBlock = ReadBlock(r)
            b.Items = HomepageBlockItems.GetForBlock(b.ID.ToString())
            Return b
        End Function

        ''' <summary>
        ''' Saves a new block at the end of its column; fills in its ID and SortOrder.
        ''' </summary>
        Public Shared Function CreateNew(ByVal b As HomepageBlock) As Boolean
            b.SortOrder = CInt(Db.Scalar("SELECT COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_HomepageBlock WHERE ColumnNumber = @p0", b.ColumnNumber))
            b.ID = Db.Insert("INSERT INTO bvc_HomepageBlock (ColumnNumber, BlockType, BlockContent, SortOrder) VALUES (@p0, @p1, @p2, @p3)", b.ColumnNumber, CInt(b.BlockType), b.BlockContent & "", b.SortOrder)
            Return b.ID > 0
        End Function

        ''' <summary>
        ''' Saves the block's column, type, content and sort order; False when there is no block with its ID.
        ''' </summary>
        Public Shared Function Update(ByVal b As HomepageBlock) As Boolean
            Return Db.Execute("UPDATE bvc_HomepageBlock SET ColumnNumber = @p0, BlockType = @p1, BlockContent = @p2, SortOrder = @p3 WHERE ID = @p4", b.ColumnNumber, CInt(b.BlockType), b.BlockContent & "", b.SortOrder, b.ID) > 0
        End Function

        ''' <summary>
        ''' Removes a block and its items; False when there was no block with that ID.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_HomepageBlockItem WHERE BlockID = @p0", id)
            Return Db.Execute("DELETE FROM bvc_HomepageBlock WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' Swaps the block with the one above it in the column. False, and nothing changes, when
        ''' it is already first or is not in that column.
        ''' </summary>
        Public Shared Function MoveUp(ByVal blockID As String, ByVal columnNumber As Integer) As Boolean
            Return Move(blockID, columnNumber, -1)
        End Function

        ''' <summary>
        ''' Swaps the block with the one below it in the column. False, and nothing changes, when
        ''' it is already last or is not in that column.
        ''' </summary>
        Public Shared Function MoveDown(ByVal blockID As String, ByVal columnNumber As Integer) As Boolean
            Return Move(blockID, columnNumber, 1)
        End Function

        ' Swaps the block with its neighbour at the offset and numbers the column's blocks 1, 2, ...
        ' in their new order.
        Private Shared Function Move(ByVal blockID As String, ByVal columnNumber As Integer, ByVal offset As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT ID FROM bvc_HomepageBlock WHERE ColumnNumber = @p0 ORDER BY SortOrder, ID", columnNumber)
            Return CatalogServices.Categories.SwapInOrder(dt, blockID, offset, "UPDATE bvc_HomepageBlock SET SortOrder = @p0 WHERE ID = @p1")
        End Function

        ''' <summary>
        ''' Saves a new item at the end of the block's items; fills in its ID, BlockID and SortOrder.
        ''' </summary>
        Public Shared Function AddItemToBlock(ByVal bi As HomepageBlockItem, ByVal blockID As Integer) As Boolean
            bi.BlockID = blockID
            bi.SortOrder = CInt(Db.Scalar("SELECT COALESCE(MAX(SortOrder), 0) + 1 FROM bvc_HomepageBlockItem WHERE BlockID = @p0", blockID))
            bi.ID = Db.Insert("INSERT INTO bvc_HomepageBlockItem (BlockID, ItemContent, SortOrder) VALUES (@p0, @p1, @p2)", blockID, bi.ItemContent & "", bi.SortOrder)
            Return bi.ID > 0
        End Function

        Private Shared Function ReadBlock(ByVal r As DataRow) As HomepageBlock
            Dim b As New HomepageBlock
            b.ID = CInt(r("ID"))
            b.ColumnNumber = CInt(r("ColumnNumber"))
            b.BlockType = CType(CInt(r("BlockType")), HomepageBlockType)
            b.BlockContent = r("BlockContent") & ""
            b.SortOrder = CInt(r("SortOrder"))
            Return b
        End Function

    End Class

End Namespace
