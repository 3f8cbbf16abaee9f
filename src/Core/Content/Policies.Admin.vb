Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    Partial Public Class Policies

        ''' <summary>
        ''' The section with the id: columns ID, PolicyType, Name, Description, SortOrder; no rows
        ''' when there is none. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetByID(ByVal id As String) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, PolicyType, Name, Description, SortOrder FROM bvc_Policy WHERE ID = @p0", id))
        End Function

        ''' <summary>
        ''' Adds a section to a kind of policy at the sort order given; returns its new ID.
        ''' </summary>
        Public Shared Function CreateNew(ByVal name As String, ByVal description As String, ByVal policyType As PolicyTypes, ByVal sortOrder As Integer) As Integer
            Return Db.Insert("INSERT INTO bvc_Policy (PolicyType, Name, Description, SortOrder) VALUES (@p0, @p1, @p2, @p3)", CInt(policyType), name & "", description & "", sortOrder)
        End Function

        ''' <summary>
        ''' Removes a section; False when there is no section with that ID.
        ''' </summary>
        Public Shared Function Delete(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_Policy WHERE ID = @p0", id) > 0
        End Function

        ''' <summary>
        ''' Moves a section one place earlier among the sections of its kind. False, with nothing
        ''' changed, for the first section or an id not of that kind.
        ''' </summary>
        Public Shared Function MoveUp(ByVal id As String, ByVal policyType As PolicyTypes) As Boolean
            Return Move(id, policyType, -1)
        End Function

        ''' <summary>
        ''' Moves a section one place later among the sections of its kind. False, with nothing
        ''' changed, for the last section or an id not of that kind.
        ''' </summary>
        Public Shared Function MoveDown(ByVal id As String, ByVal policyType As PolicyTypes) As Boolean
            Return Move(id, policyType, 1)
        End Function

        ' Swaps the section with its neighbour in the kind's order, then numbers the kind's sections
        ' 1, 2, 3... in the new order (so sections sharing a sort order are moved too).
        Private Shared Function Move(ByVal id As String, ByVal policyType As PolicyTypes, ByVal offset As Integer) As Boolean
            Return CatalogServices.Categories.SwapInOrder(GetByType(policyType), id, offset, "UPDATE bvc_Policy SET SortOrder = @p0 WHERE ID = @p1")
        End Function

    End Class

End Namespace
