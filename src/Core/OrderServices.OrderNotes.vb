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
                        Dim n As New Orders.OrderNote
                        n.ID = CInt(r("ID"))
                        n.OrderID = CInt(r("OrderID"))
                        n.AuditDate = CDate(r("AuditDate"))
                        n.Note = r("Note") & ""
                        list.Add(n)
                    Next
                End If
                Return CType(list.ToArray(GetType(Orders.OrderNote)), Orders.OrderNote())
            End Function

        End Class

    End Class

End Namespace
