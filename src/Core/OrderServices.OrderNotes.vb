Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' The store's notes on orders (bvc_OrderNote).
        ''' </summary>
        Public Class OrderNotes

            ''' <summary>
            ''' Stores the note as a new note of its order and gives it its new ID.
            ''' </summary>
            Public Shared Function CreateNew(ByRef n As Orders.OrderNote) As Boolean
                If n Is Nothing Then Return False
                n.ID = Db.Insert("INSERT INTO bvc_OrderNote (OrderID, AuditDate, Note) VALUES (@p0, @p1, @p2)", n.OrderID, n.AuditDate, n.Note & "")
                Return n.ID > 0
            End Function

            ''' <summary>
            ''' Deletes the note. False when there is no such note.
            ''' </summary>
            Public Shared Function Delete(ByVal noteID As Integer) As Boolean
                Return Db.Execute("DELETE FROM bvc_OrderNote WHERE ID = @p0", noteID) > 0
            End Function

            ''' <summary>
            ''' The notes of the order, oldest first.
            ''' </summary>
            Friend Shared Function GetNotesForOrder(ByVal orderID As Integer) As Orders.OrderNote()
                Dim list As New ArrayList
                If orderID > 0 Then
                    For Each r As DataRow In Db.GetTable("SELECT ID, OrderID, AuditDate, Note FROM bvc_OrderNote WHERE OrderID = @p0 ORDER BY AuditDate, ID", orderID).Rows
                        list.Add(FromRow(r))
                    Next
                End If
                Return CType(list.ToArray(GetType(Orders.OrderNote)), Orders.OrderNote())
            End Function

            ''' <summary>
            ''' The note with that ID, or Nothing.
            ''' </summary>
            Public Shared Function GetNoteByID(ByVal noteID As Integer) As Orders.OrderNote
                Dim r As DataRow = Db.GetRow("SELECT ID, OrderID, AuditDate, Note FROM bvc_OrderNote WHERE ID = @p0", noteID)
                If r Is Nothing Then Return Nothing
                Return FromRow(r)
            End Function

            ''' <summary>
            ''' Stores the note's order, date and text. False when there is no such note.
            ''' </summary>
            Public Shared Function Update(ByRef n As Orders.OrderNote) As Boolean
                If n Is Nothing Then Return False
                Return Db.Execute("UPDATE bvc_OrderNote SET OrderID = @p0, AuditDate = @p1, Note = @p2 WHERE ID = @p3", n.OrderID, n.AuditDate, n.Note & "", n.ID) > 0
            End Function

            Private Shared Function FromRow(ByVal r As DataRow) As Orders.OrderNote
                Dim n As New Orders.OrderNote
                n.ID = CInt(r("ID"))
                n.OrderID = CInt(r("OrderID"))
                n.AuditDate = CDate(r("AuditDate"))
                n.Note = r("Note") & ""
                Return n
            End Function

        End Class

    End Class

End Namespace
