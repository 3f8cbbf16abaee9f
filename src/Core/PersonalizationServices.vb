Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Picks the style sheet a store page links to.
    ''' </summary>
    Public Class PersonalizationServices

        Public Shared Function GetPersonalizedStyleSheet() As String
            Return WebAppSettings.SiteStandardRoot & "styles.css"
        End Function

    End Class

End Namespace
