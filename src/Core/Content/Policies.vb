Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Content

Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' The store's policy texts (privacy, terms, shipping, returns, affiliate program, ...), kept in
    ''' bvc_Policy as sections of a heading (Name) and text (Description) under a PolicyType, shown
    ''' in their SortOrder.
    ''' </summary>
    Public Class Policies

        ''' <summary>
        ''' The sections of one kind of policy in their sort order: columns ID, PolicyType, Name,
        ''' Description, SortOrder. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function GetByType(ByVal policyType As PolicyTypes) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, PolicyType, Name, Description, SortOrder FROM bvc_Policy WHERE PolicyType = @p0 ORDER BY SortOrder, ID", CInt(policyType)))
        End Function

    End Class

End Namespace
