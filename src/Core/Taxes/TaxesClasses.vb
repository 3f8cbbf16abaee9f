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

        ''' <summary>
        ''' Stores a new tax class with the name and returns it with its ID.
        ''' </summary>
        Public Shared Function CreateNewTaxClass(ByVal taxName As String) As Taxes.TaxClass
            Dim t As New Taxes.TaxClass
            t.DisplayName = taxName & ""
            t.ID = Db.Insert("INSERT INTO bvc_TaxClass (DisplayName) VALUES (@p0)", t.DisplayName)
            Return t
        End Function

        ''' <summary>
        ''' Deletes the tax class with the id.
        ''' </summary>
        Public Shared Function DeleteTaxClass(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_TaxClass WHERE ID = @p0", id) > 0
        End Function

    End Class

End Namespace
