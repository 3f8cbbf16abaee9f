Imports System
Imports TorriTra.IXNOTRO.Core
Imports System.Text.RegularExpressions

''' <summary>
''' Base for admin pages that moves each request between the secure and standard roots, following
''' the page flags and the store's SSL settings.
''' </summary>
Public Class BaseAdminPage
    Inherits System.Web.UI.Page

#Region "Enums"

    Private Enum SSLRedirectTo
        SSL = 1
        NonSSL = 2
    End Enum

#End Region

#Region "Page Properties"

    Private _PageTitle As String = ""
    ''' <summary>
    ''' Gets or Sets the title of the page.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PageTitle() As String
        Get
            Return _PageTitle
        End Get
        Set(ByVal value As String)
            _PageTitle = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to True, so derived pages count as needing SSL unless they set False.
    ''' </summary>
    Private _RequiresSSL As Boolean = True
    ''' <summary>
    ''' Sets a flag to determine if the page reqires SSL. 
    ''' </summary>
    ''' <value>Boolean -- defaults to true.</value>
    ''' <remarks>There are settings in the administration area that can override these settings.</remarks>
    Public Property RequiresSSL() As Boolean
        Get
            Return _RequiresSSL
        End Get
        Set(ByVal value As Boolean)
            _RequiresSSL = value
        End Set
    End Property

    Private _RequiresSSLForCC As Boolean = False
    ''' <summary>
    ''' Sets a flag to determine if the page reqires SSL for Credit Card use on the site. 
    ''' </summary>
    ''' <value>Boolean -- false by default</value>
    ''' <remarks>In most cases, this will not be needed, because the RequiresSSL is used in most cases.</remarks>
    Public Property RequiresSSLForCC() As Boolean
        Get
            Return _RequiresSSLForCC
        End Get
        Set(ByVal value As Boolean)
            _RequiresSSLForCC = value
        End Set
    End Property

    Private _IsLoginPage As Boolean = False
    ''' <summary>
    ''' Sets a flag to determine if the page is the login page.
    ''' </summary>
    ''' <value>Boolean -- false by default</value>
    ''' <remarks>This is very important as the site will always redirect to SSL unless explicity told otherwise.</remarks>
    Public Property IsLoginPage() As Boolean
        Get
            Return _IsLoginPage
        End Get
        Set(ByVal value As Boolean)
            _IsLoginPage = value
        End Set
    End Property

#End Region

#Region "Page Events"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Equal roots mean switching cannot change the URL, so no redirect is tried.
        If (WebAppSettings.SiteSecureRoot.ToLower <> WebAppSettings.SiteStandardRoot.ToLower) Then
            If RequiresSSL Then 'The current page requires SSL.
                If WebAppSettings.UseSslForAdmin Then  ' SSL forced for admin.
                    If Request.IsSecureConnection = False Then
                        SSLRedirect(SSLRedirectTo.SSL)
                    End If

                Else ' We do not need to force the SSL.
                    If (RequiresSSLForCC) Then ' The current page requires SSL for Credit Card.
                        If Request.IsSecureConnection = False Then
                            SSLRedirect(SSLRedirectTo.SSL)
                        End If
                    Else ' SSL not forced, and SSL for Credit card is not forced.
                        ' Neither admin SSL nor card SSL is required here, so secure requests go
                        ' back to the standard root.
                        If Request.IsSecureConnection Then
                            SSLRedirect(SSLRedirectTo.NonSSL)
                        End If
                    End If
                End If

            Else ' The current page does not require SSL.
                If Request.IsSecureConnection Then
                    SSLRedirect(SSLRedirectTo.NonSSL)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Base Admin Pages Procedures and Functions"

    Private Sub SSLRedirect(ByVal RedirectTo As SSLRedirectTo)

        ' Equals UseSslForAdmin Or Not IsLoginPage: with admin SSL off, the login page is never
        ' redirected.
        If (WebAppSettings.UseSslForAdmin = True) Or (WebAppSettings.UseSslForAdmin = False And Me.IsLoginPage = False) Then
            ' Case and encoding are stripped from the roots. The page URL keeps its own case and
            ' encoding, and the root is matched against it ignoring case.
            Dim CurrentPageURL As String = Me.Request.Url.AbsoluteUri.Trim
            Dim SecureURL As String = WebAppSettings.SiteSecureRoot.ToLower.Trim
            Dim StandardURL As String = WebAppSettings.SiteStandardRoot.ToLower.Trim
            RemoveAllEncoding(StandardURL)
            RemoveAllEncoding(SecureURL)

            Select Case RedirectTo
                Case SSLRedirectTo.NonSSL
                    ' The root is used as a regex pattern: every match is replaced, and '.'
                    ' matches any character.
                    Me.Response.Redirect(Regex.Replace(CurrentPageURL, SecureURL, StandardURL, RegexOptions.IgnoreCase))
                Case SSLRedirectTo.SSL
                    ' Without UseSsl the request stays on the plain connection.
                    If WebAppSettings.UseSsl Then
                        Me.Response.Redirect(Regex.Replace(CurrentPageURL, StandardURL, SecureURL, RegexOptions.IgnoreCase))
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Decodes until a pass changes nothing: "%2541" gives "%41", then "A", then stops.
    ''' </summary>
    Private Sub RemoveAllEncoding(ByRef URL As String)
        Dim prevURL As String = ""
        Do Until URL = prevURL
            prevURL = URL
            URL = System.Web.HttpUtility.UrlDecode(prevURL)
        Loop
    End Sub

#End Region

End Class
