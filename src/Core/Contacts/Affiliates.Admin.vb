Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Contacts

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' The admin side of affiliates: reading, listing, changing and removing them, and their
    ''' referrals for the affiliate report.
    ''' </summary>
    Partial Public Class Affiliates

        Private Const AffiliateColumns As String = "ID, DisplayName, CommissionAmount, CommissionType, ReferralDays, TaxID, DriversLicenseNumber, WebSiteURL, StyleSheet, " & _
            "FirstName, MiddleInitial, LastName, CompanyName, StreetLine1, StreetLine2, City, StateName, StateCode, PostalCode, CountryName, CountryCode, PhoneNumber, FaxNumber"

        ''' <summary>
        ''' The affiliate with its address; Nothing when there is none with that ID.
        ''' </summary>
        Public Shared Function GetAffiliate(ByVal affiliateID As Integer) As Affiliate
            Dim r As DataRow = Db.GetRow("SELECT " & AffiliateColumns & " FROM bvc_Affiliate WHERE ID = @p0", affiliateID)
            If r Is Nothing Then Return Nothing
            Dim a As New Affiliate
            a.ID = CInt(r("ID"))
            a.DisplayName = r("DisplayName") & ""
            a.CommissionAmount = CDec(r("CommissionAmount"))
            a.CommissionType = CType(CInt(r("CommissionType")), AffiliateCommissionType)
            a.ReferralDays = CInt(r("ReferralDays"))
            a.TaxID = r("TaxID") & ""
            a.DriversLicenseNumber = r("DriversLicenseNumber") & ""
            a.WebSiteURL = r("WebSiteURL") & ""
            a.StyleSheet = r("StyleSheet") & ""
            Dim ad As New Address
            ' The address lives in the affiliate's own row, so it shares the affiliate's ID.
            ad.ID = a.ID
            ad.FirstName = r("FirstName") & ""
            ad.MiddleInitial = r("MiddleInitial") & ""
            ad.LastName = r("LastName") & ""
            ad.CompanyName = r("CompanyName") & ""
            ad.StreetLine1 = r("StreetLine1") & ""
            ad.StreetLine2 = r("StreetLine2") & ""
            ad.City = r("City") & ""
            ad.StateName = r("StateName") & ""
            ad.StateCode = CInt(r("StateCode"))
            ad.PostalCode = r("PostalCode") & ""
            ad.CountryName = r("CountryName") & ""
            ad.CountryCode = r("CountryCode") & ""
            ad.PhoneNumber = r("PhoneNumber") & ""
            ad.FaxNumber = r("FaxNumber") & ""
            a.Address = ad
            Return a
        End Function

        ''' <summary>
        ''' Every affiliate by display name, one row each with the columns of bvc_Affiliate: ID,
        ''' DisplayName, CommissionAmount, CommissionType, ReferralDays, TaxID,
        ''' DriversLicenseNumber, WebSiteURL, StyleSheet and the address fields. The table belongs
        ''' to a DataSet.
        ''' </summary>
        Public Shared Function ToDataTable() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT " & AffiliateColumns & " FROM bvc_Affiliate ORDER BY DisplayName, ID"))
        End Function

        ''' <summary>
        ''' Saves the affiliate's fields and address over its row; False when there is no affiliate
        ''' with its ID.
        ''' </summary>
        Public Shared Function Update(ByRef a As Affiliate) As Boolean
            Dim ad As Address = a.Address
            If ad Is Nothing Then ad = New Address
            Return Db.Execute("UPDATE bvc_Affiliate SET DisplayName = @p0, CommissionAmount = @p1, CommissionType = @p2, ReferralDays = @p3, TaxID = @p4, DriversLicenseNumber = @p5, " & _
                "WebSiteURL = @p6, StyleSheet = @p7, FirstName = @p8, MiddleInitial = @p9, LastName = @p10, CompanyName = @p11, StreetLine1 = @p12, StreetLine2 = @p13, City = @p14, " & _
                "StateName = @p15, StateCode = @p16, PostalCode = @p17, CountryName = @p18, CountryCode = @p19, PhoneNumber = @p20, FaxNumber = @p21 WHERE ID = @p22", _
                a.DisplayName & "", a.CommissionAmount, CInt(a.CommissionType), a.ReferralDays, a.TaxID & "", a.DriversLicenseNumber & "", a.WebSiteURL & "", a.StyleSheet & "", _
                ad.FirstName & "", ad.MiddleInitial & "", ad.LastName & "", ad.CompanyName & "", ad.StreetLine1 & "", ad.StreetLine2 & "", ad.City & "", ad.StateName & "", ad.StateCode, _
                ad.PostalCode & "", ad.CountryName & "", ad.CountryCode & "", ad.PhoneNumber & "", ad.FaxNumber & "", a.ID) > 0
        End Function

        ''' <summary>
        ''' Removes the affiliate and its recorded referrals; False when there was no affiliate with
        ''' that ID. Orders keep the AffiliateID they were credited to.
        ''' </summary>
        Public Shared Function Delete(ByVal affiliateID As Integer) As Boolean
            Db.Execute("DELETE FROM bvc_AffiliateReferral WHERE AffiliateID = @p0", affiliateID)
            Return Db.Execute("DELETE FROM bvc_Affiliate WHERE ID = @p0", affiliateID) > 0
        End Function

        ''' <summary>
        ''' The referrals recorded for the affiliate from startDate to the end of the day of endDate,
        ''' oldest first: columns ID, AffiliateID, TimeOfReferral, ReferrerURL. The table belongs to
        ''' a DataSet.
        ''' </summary>
        Public Shared Function GetReferrals(ByVal affiliateID As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime) As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT ID, AffiliateID, TimeOfReferral, ReferrerURL FROM bvc_AffiliateReferral " & _
                "WHERE AffiliateID = @p0 AND TimeOfReferral >= @p1 AND TimeOfReferral < @p2 ORDER BY TimeOfReferral, ID", _
                affiliateID, startDate, endDate.Date.AddDays(1)))
        End Function

    End Class

End Namespace
