Namespace TorriTra.IXNOTRO.Core.Content

    ''' <summary>
    ''' A country addresses can be in (bvc_Country). Code is the culture code the store keys
    ''' countries by ("en-US", the form of WebAppSettings.SiteCultureCode); ISOCode is the
    ''' two-letter ISO 3166 code ("US"). Only active countries are offered in address forms.
    ''' </summary>
    Public Class Country
        Public Property Code As String = ""
        Public Property DisplayName As String = ""
        Public Property ISOCode As String = ""
        Public Property Active As Boolean = True
    End Class

End Namespace
