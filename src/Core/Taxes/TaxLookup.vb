Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.TaxServices

    ''' <summary>
    ''' Finds the tax rate for an address and a tax class in the store's rates (bvc_Tax).
    ''' </summary>
    Public Class TaxLookup

        ''' <summary>
        ''' The percentage (7.25 for 7.25 %) charged on items of the tax class shipped to the
        ''' address: the sum of the rates of the country whose region is the region or 0 (all
        ''' regions), whose postal code is the postal code or empty (all), and whose tax class is
        ''' the tax class or 0 (all taxable items). 0 when no rate covers it.
        ''' </summary>
        Public Shared Function GetRate(ByVal countryCode As String, ByVal regionID As Integer, ByVal postalCode As String, ByVal taxClass As Integer) As Decimal
            If (countryCode & "").Trim.Length = 0 Then Return 0D
            Dim rate As Object = Db.Scalar("SELECT SUM(Rate) FROM bvc_Tax WHERE CountryCode = @p0 AND (RegionID = 0 OR RegionID = @p1) " & _
                "AND (TRIM(PostalCode) = '' OR TRIM(PostalCode) = @p2) AND (TaxClass = 0 OR TaxClass = @p3)", _
                countryCode.Trim, regionID, (postalCode & "").Trim, taxClass)
            If rate Is Nothing Then Return 0D
            Return CDec(rate)
        End Function

    End Class

End Namespace
