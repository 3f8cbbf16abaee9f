Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' A page of the store's own text (shown by custom.aspx?id=N), optionally linked from the
    ''' footer menu under its MenuName. Stored in bvc_CustomPage.
    ''' </summary>
    Public Class CustomPage

        ''' <summary>
        ''' Every custom page, in the order they were created: columns ID, Name, Content, MenuName,
        ''' ShowInBottomMenu (1 or 0).
        ''' </summary>
        Public Function GetAllToDataTable() As DataTable
            Return Db.GetTable("SELECT ID, Name, Content, MenuName, ShowInBottomMenu FROM bvc_CustomPage ORDER BY ID")
        End Function

    End Class

End Namespace
