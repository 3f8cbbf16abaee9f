Imports TorriTra.IXNOTRO.Core
Imports System.Web

''' <summary>
''' Base page for the store. It redirects when the store is closed, switches between secure and
''' plain roots, and records affiliate referrals.
''' </summary>
Public Class BaseStorePage
    Inherits System.Web.UI.Page
    Private _PageTitle As String = ""
    Private _RequiresSSL As Boolean = False

    Public Property PageTitle() As String
        Get
            Return _PageTitle
        End Get
        Set(ByVal Value As String)
            _PageTitle = Value
        End Set
    End Property
    Public Property RequiresSSL() As Boolean
        Get
            Return _RequiresSSL
        End Get
        Set(ByVal Value As Boolean)
            _RequiresSSL = Value
        End Set
    End Property
    Private Enum SSLRedirectTo
        SSL = 1
        NonSSL = 2
    End Enum
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If WebAppSettings.StoreClosed Then
            ' Response.Redirect ends the response, so no later step runs when the store is closed.
            Response.Redirect("closed.aspx")
        End If

        ' Protocol switching happens only when the secure and standard roots differ, ignoring
        ' case.
        If WebAppSettings.SiteSecureRoot.ToLower <> WebAppSettings.SiteStandardRoot.ToLower Then
            If RequiresSSL Then
                ' With UseSsl off, even pages that require SSL are sent back to the plain root.
                If WebAppSettings.UseSsl Then
                    If Request.IsSecureConnection = False Then
                        SSLRedirect(SSLRedirectTo.SSL)
                    End If
                Else
                    If Request.IsSecureConnection Then
                        SSLRedirect(SSLRedirectTo.NonSSL)
                    End If
                End If
            Else
                If Request.IsSecureConnection Then
                    'Some pages may already have originated under the wrong protocol so we want to send the user back to where they originated.
                    SSLRedirect(SSLRedirectTo.NonSSL)
                End If
            End If
        End If
        'If there is an affiliate id in the request record a referral for the affiliate
        If Request.Params(WebAppSettings.AffiliateQueryStringName) IsNot Nothing Then
            Dim affID As Integer = 0
            Try
                ' Non-numeric or out-of-range values throw here and are ignored, so no referral is
                ' recorded.
                affID = Convert.ToInt32(Request.Params(WebAppSettings.AffiliateQueryStringName))
                ContactServices.Affiliates.RecordReferral(affID)
            Catch ex As Exception ' They probably put something wierd in the query string
            End Try
        End If
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        If Header IsNot Nothing AndAlso PageTitle.Length > 0 Then Header.Title = PageTitle
    End Sub

    ''' <summary>
    ''' Swaps one root for the other inside the current absolute URL. The roots are lowercased and
    ''' decoded and matched without regard to case; the rest of the URL is kept as requested.
    ''' </summary>
    Private Sub SSLRedirect(ByVal RedirectTo As SSLRedirectTo)
        Dim CurrentLocation As String = Request.Url.AbsoluteUri.Trim
        Dim StandardRoot As String = WebAppSettings.SiteStandardRoot.ToLower.Trim
        Dim SSLRoot As String = WebAppSettings.SiteSecureRoot.ToLower.Trim
        RemoveAllEncoding(StandardRoot)
        RemoveAllEncoding(SSLRoot)
        Select Case RedirectTo
            Case SSLRedirectTo.NonSSL
                Response.Redirect(System.Text.RegularExpressions.Regex.Replace(CurrentLocation, SSLRoot, StandardRoot, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
            Case SSLRedirectTo.SSL
                Response.Redirect(System.Text.RegularExpressions.Regex.Replace(CurrentLocation, StandardRoot, SSLRoot, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
        End Select

    End Sub
    ''' <summary>
    ''' Decodes repeatedly until the value stops changing. For example, "%2520" becomes "%20", then
    ''' a space, and then decoding stops.
    ''' </summary>
    Private Sub RemoveAllEncoding(ByRef URL As String)
        Dim LastValue As String = ""
        While URL <> LastValue
            LastValue = URL
            URL = System.Web.HttpUtility.UrlDecode(LastValue)
        End While
    End Sub
End Class
