Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.ContactServices

    ''' <summary>
    ''' Referrals that affiliates send to the store.
    ''' </summary>
    Partial Public Class Affiliates

        Private Const CookieName As String = "AffiliateID"

        ''' <summary>
        ''' Records a visit sent by the affiliate and remembers the affiliate in a cookie for
        ''' AffiliateReferralDays, so a later order is credited to it. A visitor another affiliate
        ''' already sent keeps that one unless AffiliateConflictResolution is 1 (credit the most
        ''' recent affiliate; 0 credits the first).
        ''' </summary>
        Public Shared Sub RecordReferral(ByVal affiliateID As Integer)
            Dim context As HttpContext = HttpContext.Current
            Dim referrer As String = ""
            If context IsNot Nothing AndAlso context.Request.UrlReferrer IsNot Nothing Then referrer = context.Request.UrlReferrer.ToString
            Db.Execute("INSERT INTO bvc_AffiliateReferral (AffiliateID, TimeOfReferral, ReferrerURL) VALUES (@p0, @p1, @p2)", affiliateID, DateTime.Now, referrer)
            If context IsNot Nothing AndAlso (WebAppSettings.AffiliateConflictResolution = 1 OrElse GetCurrentAffiliateID() = 0) Then
                Dim c As New HttpCookie(CookieName, affiliateID.ToString)
                c.Expires = DateTime.Now.AddDays(WebAppSettings.AffiliateReferralDays)
                context.Response.Cookies.Add(c)
            End If
        End Sub

    End Class

End Namespace
