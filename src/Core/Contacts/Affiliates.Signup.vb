Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Contacts

Namespace TorriTra.IXNOTRO.Core.ContactServices

    Partial Public Class Affiliates

        ''' <summary>
        ''' Adds the affiliate (bvc_Affiliate, its address in the same row), sets its ID and returns
        ''' it.
        ''' </summary>
        Public Shared Function CreateNew(ByRef a As Affiliate) As Integer
            Dim ad As Address = a.Address
            If ad Is Nothing Then ad = New Address
            a.ID = Db.Insert("INSERT INTO bvc_Affiliate (DisplayName, CommissionAmount, CommissionType, ReferralDays, TaxID, DriversLicenseNumber, WebSiteURL, StyleSheet, " & _
                "FirstName, MiddleInitial, LastName, CompanyName, StreetLine1, StreetLine2, City, StateName, StateCode, PostalCode, CountryName, CountryCode, PhoneNumber, FaxNumber) " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21)", _
                a.DisplayName & "", a.CommissionAmount, CInt(a.CommissionType), a.ReferralDays, a.TaxID & "", a.DriversLicenseNumber & "", a.WebSiteURL & "", a.StyleSheet & "", _
                ad.FirstName & "", ad.MiddleInitial & "", ad.LastName & "", ad.CompanyName & "", ad.StreetLine1 & "", ad.StreetLine2 & "", ad.City & "", ad.StateName & "", ad.StateCode, _
                ad.PostalCode & "", ad.CountryName & "", ad.CountryCode & "", ad.PhoneNumber & "", ad.FaxNumber & "")
            Return a.ID
        End Function

        ''' <summary>
        ''' The link an affiliate gives out: the store's home page with the affiliate's ID in the
        ''' AffiliateQueryStringName parameter, which store pages record as a referral.
        ''' </summary>
        Public Shared Function GetDefaultLink(ByVal affiliateID As Integer) As String
            Return WebAppSettings.SiteStandardRoot & "default.aspx?" & WebAppSettings.AffiliateQueryStringName & "=" & affiliateID
        End Function

        ''' <summary>
        ''' The affiliate that referred the current visitor (the cookie RecordReferral sets), or 0
        ''' when none did or the referral has expired.
        ''' </summary>
        Public Shared Function GetCurrentAffiliateID() As Integer
            Dim context As HttpContext = HttpContext.Current
            If context Is Nothing Then Return 0
            Dim c As HttpCookie = context.Request.Cookies(CookieName)
            If c Is Nothing Then Return 0
            Dim id As Integer = 0
            Integer.TryParse(c.Value, id)
            Return id
        End Function

    End Class

End Namespace
