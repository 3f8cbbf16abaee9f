Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Builds the URLs of the store's images. Paths are relative to the site root unless noted.
    ''' </summary>
    Public Class ImageHelper

        Public Const BlankImage As String = "images/blank.gif"

        ''' <summary>
        ''' A button image of the store's look, as an absolute URL so it works from any folder.
        ''' </summary>
        Public Shared Function GetThemedButton(ByVal buttonName As String) As String
            Return WebAppSettings.SiteStandardRoot & "images/buttons/" & buttonName
        End Function

        Public Shared Function GetLogoImageURL() As String
            Return GetValidImage("images/logo.gif")
        End Function

        ''' <summary>
        ''' The image itself when it names a file under the site, otherwise the blank placeholder.
        ''' </summary>
        Public Shared Function GetValidImage(ByVal imageURL As String) As String
            If imageURL Is Nothing OrElse imageURL.Trim.Length = 0 Then Return BlankImage
            Dim root As String = HttpRuntime.AppDomainAppPath
            If root IsNot Nothing AndAlso Not imageURL.Contains("://") AndAlso Not System.IO.File.Exists(System.IO.Path.Combine(root, imageURL.TrimStart("/"c).Replace("\"c, "/"c))) Then Return BlankImage
            Return imageURL
        End Function

        Public Shared Function GetErrorIconTag() As String
            Return "<img src=""" & WebAppSettings.SiteStandardRoot & "images/buttons/ErrorIcon.gif"" alt=""*"" border=""0"">"
        End Function

    End Class

End Namespace
