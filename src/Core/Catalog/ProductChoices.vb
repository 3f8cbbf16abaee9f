Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Product choices (bvc_ProductChoice) and which products have them, in what order
    ''' (bvc_ProductXChoice).
    ''' </summary>
    Public Class ProductChoices

        Private Const Columns As String = "c.ID, c.IsShared, c.PropertyName, c.DisplayName, c.TypeCode, c.TextRows, c.TextColumns, c.TextWrap, COALESCE(c.Html, '') AS Html"

        ''' <summary>
        ''' The choice with its items, or Nothing when there is no choice with that ID.
        ''' </summary>
        Public Shared Function GetProductChoice(ByVal id As Integer) As ProductChoice
            Dim r As DataRow = Db.GetRow("SELECT " & Columns & " FROM bvc_ProductChoice c WHERE c.ID = @p0", id)
            If r Is Nothing Then Return Nothing
            Return FromRow(r)
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As ProductChoice
            Dim pc As New ProductChoice
            pc.ID = CInt(r("ID"))
            pc.IsShared = (CInt(r("IsShared")) = 1)
            pc.PropertyName = r("PropertyName") & ""
            pc.DisplayName = r("DisplayName") & ""
            pc.TypeCode = CType(CInt(r("TypeCode")), ProductChoiceType)
            pc.TextRows = CInt(r("TextRows"))
            pc.TextColumns = CInt(r("TextColumns"))
            pc.TextWrap = (CInt(r("TextWrap")) = 1)
            pc.Html = r("Html") & ""
            pc.Items = ProductChoicesItems.GetItemsForChoice(pc.ID.ToString)
            Return pc
        End Function

        ''' <summary>
        ''' Stores pc as a new choice (its items are not stored) and sets its ID.
        ''' </summary>
        Public Shared Function CreateNew(ByRef pc As ProductChoice) As Boolean
            If pc Is Nothing Then Return False
            Try
                pc.ID = Db.Insert("INSERT INTO bvc_ProductChoice (IsShared, PropertyName, DisplayName, TypeCode, TextRows, TextColumns, TextWrap, Html) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", _
                    If(pc.IsShared, 1, 0), pc.PropertyName & "", pc.DisplayName & "", CInt(pc.TypeCode), pc.TextRows, pc.TextColumns, If(pc.TextWrap, 1, 0), pc.Html & "")
                Return pc.ID > 0
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Saves the choice's fields (not its items). False when no choice has its ID.
        ''' </summary>
        Public Shared Function Update(ByRef pc As ProductChoice) As Boolean
            If pc Is Nothing Then Return False
            If CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductChoice WHERE ID = @p0", pc.ID)) = 0 Then Return False
            Db.Execute("UPDATE bvc_ProductChoice SET IsShared = @p0, PropertyName = @p1, DisplayName = @p2, TypeCode = @p3, TextRows = @p4, TextColumns = @p5, TextWrap = @p6, Html = @p7 WHERE ID = @p8", _
                If(pc.IsShared, 1, 0), pc.PropertyName & "", pc.DisplayName & "", CInt(pc.TypeCode), pc.TextRows, pc.TextColumns, If(pc.TextWrap, 1, 0), pc.Html & "", pc.ID)
            Return True
        End Function

        ''' <summary>
        ''' Deletes the choice with its items and takes it off its product. A shared choice that
        ''' products still have is in use and is not deleted (False).
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT IsShared FROM bvc_ProductChoice WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            If CInt(r("IsShared")) = 1 AndAlso CInt(Db.Scalar("SELECT COUNT(*) FROM bvc_ProductXChoice WHERE ChoiceID = @p0", id)) > 0 Then Return False
            Db.Execute("DELETE FROM bvc_ProductXChoice WHERE ChoiceID = @p0", id)
            Db.Execute("DELETE FROM bvc_ProductChoiceItem WHERE ChoiceID = @p0", id)
            Return Db.Execute("DELETE FROM bvc_ProductChoice WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' Makes a copy of the choice, with copies of its items, named newName (its
        ''' PropertyName); the copy is shared when the source is. False when there is no such
        ''' choice.
        ''' </summary>
        Public Shared Function Clone(ByVal newName As String, ByVal sourceChoiceID As Integer) As Boolean
            Return CopyChoice(sourceChoiceID, newName) > 0
        End Function

        ''' <summary>
        ''' Copies the choice and its items under the PropertyName newName; returns the copy's ID,
        ''' or 0 when there is no such choice.
        ''' </summary>
        Friend Shared Function CopyChoice(ByVal sourceChoiceID As Integer, ByVal newName As String) As Integer
            Dim pc As ProductChoice = GetProductChoice(sourceChoiceID)
            If pc Is Nothing Then Return 0
            pc.PropertyName = newName & ""
            If Not CreateNew(pc) Then Return 0
            For Each item As ProductChoiceItem In pc.Items
                item.ChoiceID = pc.ID
                Db.Insert("INSERT INTO bvc_ProductChoiceItem (ChoiceID, DisplayText, DisplayValue, PriceAdjustment, CostAdjustment, WeightAdjustment, ShippingCostAdjustment, ImageURL, Selected, NullItem, SortOrder) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", _
                    item.ChoiceID, item.DisplayText & "", item.DisplayValue & "", item.PriceAdjustment, item.CostAdjustment, item.WeightAdjustment, item.ShippingCostAdjustment, item.ImageURL & "", If(item.Selected, 1, 0), If(item.NullItem, 1, 0), item.SortOrder)
            Next
            Return pc.ID
        End Function

        ''' <summary>
        ''' The shared choices, by name. Columns: ID, IsShared, PropertyName, DisplayName, TypeCode,
        ''' TextRows, TextColumns, TextWrap, Html. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetAllShared() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & Columns & " FROM bvc_ProductChoice c WHERE c.IsShared = 1 ORDER BY c.PropertyName, c.ID"))
        End Function

        ''' <summary>
        ''' The product's choices, each with its items, in the product's order (an empty array
        ''' when it has none).
        ''' </summary>
        Public Shared Function GetChoicesForProduct(ByVal productID As String) As ProductChoice()
            Dim dt As DataTable = ProductChoiceTable(productID)
            Dim result(dt.Rows.Count - 1) As ProductChoice
            For i As Integer = 0 To dt.Rows.Count - 1
                result(i) = FromRow(dt.Rows(i))
            Next
            Return result
        End Function

        ''' <summary>
        ''' The product's choices in its order, as one table "Choices" with GetAllShared's columns
        ''' and SortOrder (the choice's place on the product).
        ''' </summary>
        Public Shared Function GetChoicesForProductAsDataSet(ByVal productID As String) As DataSet
            Dim dt As DataTable = ProductChoiceTable(productID)
            dt.TableName = "Choices"
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            Return ds
        End Function

        Private Shared Function ProductChoiceTable(ByVal productID As String) As DataTable
            Return Db.GetTable("SELECT " & Columns & ", x.SortOrder FROM bvc_ProductXChoice x INNER JOIN bvc_ProductChoice c ON c.ID = x.ChoiceID WHERE x.ProductID = @p0 ORDER BY x.SortOrder, c.ID", productID)
        End Function

        ''' <summary>
        ''' Moves the choice one place up among the product's choices. False when it is first
        ''' already or the product does not have it.
        ''' </summary>
        Public Shared Function MoveUp(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            Return MoveChoice(productID, productChoiceID, -1)
        End Function

        ''' <summary>
        ''' Moves the choice one place down among the product's choices. False when it is last
        ''' already or the product does not have it.
        ''' </summary>
        Public Shared Function MoveDown(ByVal productID As String, ByVal productChoiceID As Integer) As Boolean
            Return MoveChoice(productID, productChoiceID, 1)
        End Function

        Private Shared Function MoveChoice(ByVal productID As String, ByVal productChoiceID As Integer, ByVal direction As Integer) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT ChoiceID FROM bvc_ProductXChoice WHERE ProductID = @p0 ORDER BY SortOrder, ChoiceID", productID)
            Return Categories.SwapInOrder(dt, productChoiceID, direction, "UPDATE bvc_ProductXChoice SET SortOrder = @p0 WHERE ChoiceID = @p1 AND ProductID = @p2", productID)
        End Function

        ''' <summary>
        ''' Moves the item one place up in its choice (see ProductChoicesItems.MoveUp).
        ''' </summary>
        Public Shared Function MoveItemUp(ByVal itemID As String, ByVal choiceID As Integer) As Boolean
            Return ProductChoicesItems.MoveUp(itemID, choiceID)
        End Function

        ''' <summary>
        ''' Moves the item one place down in its choice (see ProductChoicesItems.MoveDown).
        ''' </summary>
        Public Shared Function MoveItemDown(ByVal itemID As String, ByVal choiceID As Integer) As Boolean
            Return ProductChoicesItems.MoveDown(itemID, choiceID)
        End Function

        ''' <summary>
        ''' The inventory key of one combination of choice items: their IDs from lowest to highest,
        ''' joined by "-" (such as "12-40-41"), so the same items give the same key in whatever
        ''' order they were picked. "" for no items. The caller's array is left as it was.
        ''' </summary>
        Public Shared Function GenerateInventoryKeyForItemIDs(ByVal ParamArray ids() As Integer) As String
            If ids Is Nothing OrElse ids.Length = 0 Then Return ""
            Dim sorted() As Integer = CType(ids.Clone(), Integer())
            Array.Sort(sorted)
            Dim parts(sorted.Length - 1) As String
            For i As Integer = 0 To sorted.Length - 1
                parts(i) = sorted(i).ToString
            Next
            Return String.Join("-", parts)
        End Function

    End Class

End Namespace
