Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    Public Class HomepageBlocks

        ''' <summary>
        ''' The blocks of one home page column in their sort order, each with its items in theirs.
        ''' An empty column gives an empty array.
        ''' </summary>
        Public Shared Function GetByColumn(ByVal columnNumber As Integer) As HomepageBlock()
            Dim blocks As New ArrayList
            Dim byID As New Hashtable
            For Each r As DataRow In Db.GetTable("SELECT ID, ColumnNumber, BlockType, BlockContent, SortOrder FROM bvc_HomepageBlock WHERE ColumnNumber = @p0 ORDER BY SortOrder, ID", columnNumber).Rows
                Dim b As New HomepageBlock
                b.ID = CInt(r("ID"))
                b.ColumnNumber = CInt(r("ColumnNumber"))
                b.BlockType = CType(CInt(r("BlockType")), HomepageBlockType)
                b.BlockContent = r("BlockContent") & ""
                b.SortOrder = CInt(r("SortOrder"))
                blocks.Add(b)
                byID(b.ID) = New ArrayList
            Next
            For Each r As DataRow In Db.GetTable("SELECT i.ID, i.BlockID, i.ItemContent, i.SortOrder FROM bvc_HomepageBlockItem i INNER JOIN bvc_HomepageBlock b ON b.ID = i.BlockID WHERE b.ColumnNumber = @p0 ORDER BY i.SortOrder, i.ID", columnNumber).Rows
                Dim i As New HomepageBlockItem
                i.ID = CInt(r("ID"))
                i.BlockID = CInt(r("BlockID"))
                i.ItemContent = r("ItemContent") & ""
                i.SortOrder = CInt(r("SortOrder"))
                CType(byID(i.BlockID), ArrayList).Add(i)
            Next
            For Each b As HomepageBlock In blocks
                b.Items = CType(CType(byID(b.ID), ArrayList).ToArray(GetType(HomepageBlockItem)), HomepageBlockItem())
            Next
            Return CType(blocks.ToArray(GetType(HomepageBlock)), HomepageBlock())
        End Function

    End Class

End Namespace
