Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.TaxServices

    ''' <summary>
    ''' The tax classes products are put in (bvc_TaxClass).
    ''' </summary>
    Public Class TaxesClasses

        ''' <summary>
        ''' Every tax class, by name. Columns: ID, DisplayName. The table belongs to a DataSet.
        ''' </summary>
        Public Shared Function ListTaxClasses() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, DisplayName FROM bvc_TaxClass ORDER BY DisplayName, ID"))
        End Function

    End Class

End Namespace
