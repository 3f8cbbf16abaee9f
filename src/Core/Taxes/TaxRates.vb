Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.TaxServices

    ''' <summary>
    ''' The store's tax rates (bvc_Tax); its members are reached as TaxServices.ListTaxes and
    ''' TaxServices.DeleteTax.
    ''' </summary>
    Public Module TaxRates

        ''' <summary>
        ''' Every tax rate, by country, region and postal code: columns ID, CountryCode, RegionID,
        ''' PostalCode, TaxClass, Rate. The table belongs to a DataSet.
        ''' </summary>
        Public Function ListTaxes() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, CountryCode, RegionID, PostalCode, TaxClass, Rate FROM bvc_Tax ORDER BY CountryCode, RegionID, PostalCode, ID"))
        End Function

        ''' <summary>
        ''' Deletes the tax rate with the id.
        ''' </summary>
        Public Function DeleteTax(ByVal id As Integer) As Boolean
            Return Db.Execute("DELETE FROM bvc_Tax WHERE ID = @p0", id) > 0
        End Function

    End Module

End Namespace
