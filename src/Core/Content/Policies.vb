Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The store's policy texts (privacy, terms, shipping, returns, affiliate program, ...), kept in
    ''' bvc_Policy as sections of a heading (Name) and text (Description) under a PolicyType, shown
    ''' in their SortOrder.
    ''' </summary>
    Partial Public Class Policies

        ''' <summary>
        ''' The sections of one kind of policy in their sort order: columns ID, PolicyType, Name,
        ''' Description, SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetByType(ByVal policyType As PolicyTypes) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, PolicyType, Name, Description, SortOrder FROM bvc_Policy WHERE PolicyType = @p0 ORDER BY SortOrder, ID", CInt(policyType)))
        End Function

        ''' <summary>
        ''' The text of one kind of policy without its headings: the Descriptions of its sections
        ''' in their sort order, one after another; "" when it has none.
        ''' </summary>
        Public Shared Function GetDescriptionOnlyByType(ByVal policyType As PolicyTypes) As String
            Dim sb As New System.Text.StringBuilder()
            For Each row As DataRow In GetByType(policyType).Rows
                sb.Append(row("Description") & "")
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Sets the heading and text of a section; False when there is no section with that ID.
        ''' </summary>
        Public Shared Function Update(ByVal id As Integer, ByVal name As String, ByVal description As String) As Boolean
            Return Db.Execute("UPDATE bvc_Policy SET Name = @p0, Description = @p1 WHERE ID = @p2", name & "", description & "", id) > 0
        End Function

    End Class

End Namespace
