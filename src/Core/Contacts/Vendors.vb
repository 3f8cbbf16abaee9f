Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' The store's vendors (bvc_Vendor).
    ''' </summary>
    Public Class Vendors

        ''' <summary>
        ''' Every vendor, by name. Columns: ID, DisplayName, EmailAddress. The table belongs to a
        ''' DataSet.
        ''' </summary>
        Public Shared Function ListVendors() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName, EmailAddress FROM bvc_Vendor ORDER BY DisplayName, ID"))
        End Function

    End Class

End Namespace
