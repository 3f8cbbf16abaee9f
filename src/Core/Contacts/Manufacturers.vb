Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' The manufacturers of the store's products (bvc_Manufacturer).
    ''' </summary>
    Public Class Manufacturers

        ''' <summary>
        ''' Every manufacturer, by name. Columns: ID, DisplayName, EmailAddress. The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function ListManufacturers() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName, EmailAddress FROM bvc_Manufacturer ORDER BY DisplayName, ID"))
        End Function

    End Class

End Namespace
