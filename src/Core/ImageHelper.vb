Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Builds the URLs of the store's images. Paths are relative to the site root unless noted.
    ''' </summary>
    Partial Public Class ImageHelper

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

        ''' <summary>
        ''' The absolute URL of an image under the site (a path such as images/x.gif becomes the
        ''' site's standard root followed by it); a URL with a scheme stays as it is, and no image
        ''' gives "".
        ''' </summary>
        Public Shared Function ConvertLocalImageToURL(ByVal imageURL As String) As String
            If imageURL Is Nothing OrElse imageURL.Trim.Length = 0 Then Return ""
            If imageURL.Contains("://") Then Return imageURL
            Return WebAppSettings.SiteStandardRoot & imageURL.Trim.Replace("\"c, "/"c).TrimStart("/"c)
        End Function

        Public Shared Function GetErrorIconTag() As String
            Return "<img src=""" & WebAppSettings.SiteStandardRoot & "images/buttons/ErrorIcon.gif"" alt=""*"" border=""0"">"
        End Function

        ''' <summary>
        ''' The size of an image file and its pixel dimensions.
        ''' </summary>
        Public Class ImageInfo
            Public Width As Integer
            Public Height As Integer
            Public SizeInBytes As Long

            Public ReadOnly Property FormattedDimensions() As String
                Get
                    Return Width & " x " & Height
                End Get
            End Property

            Public ReadOnly Property FormattedSize() As String
                Get
                    If SizeInBytes < 1024 Then Return SizeInBytes & " bytes"
                    Return Math.Round(SizeInBytes / 1024, 1) & " KB"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' The size and dimensions of an image under the site, zero when there is no such image.
        ''' </summary>
        Public Shared Function GetImageInformation(ByVal imageURL As String) As ImageInfo
            Dim info As New ImageInfo
            Dim file As String = System.IO.Path.Combine(HttpRuntime.AppDomainAppPath, (imageURL & "").TrimStart("/"c, "\"c).Replace("\"c, "/"c))
            If (imageURL & "").Trim.Length = 0 OrElse Not System.IO.File.Exists(file) Then Return info
            info.SizeInBytes = New System.IO.FileInfo(file).Length
            Try
                Using img As System.Drawing.Image = System.Drawing.Image.FromFile(file)
                    info.Width = img.Width
                    info.Height = img.Height
                End Using
            Catch ex As Exception
                EventLog.LogEvent(ex)
            End Try
            Return info
        End Function

        ''' <summary>
        ''' As GetImageInformation, for an image given by its absolute URL under the site's
        ''' standard or secure root; zero for a URL outside the site.
        ''' </summary>
        Public Shared Function GetImageInformationBySiteURL(ByVal siteURL As String) As ImageInfo
            Dim url As String = siteURL & ""
            For Each root As String In New String() {WebAppSettings.SiteStandardRoot, WebAppSettings.SiteSecureRoot}
                If root.Length > 0 AndAlso url.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Return GetImageInformation(url.Substring(root.Length))
            Next
            If url.Contains("://") Then Return New ImageInfo
            Return GetImageInformation(url)
        End Function

        ''' <summary>
        ''' The image's dimensions scaled down, proportions kept, to fit within maxWidth and
        ''' maxHeight; an image that fits keeps its own.
        ''' </summary>
        Public Shared Function GetProportionalImageDimensionsForImage(ByVal ii As ImageInfo, ByVal maxWidth As Integer, ByVal maxHeight As Integer) As ImageInfo
            Dim result As New ImageInfo
            result.SizeInBytes = ii.SizeInBytes
            result.Width = ii.Width
            result.Height = ii.Height
            If ii.Width > 0 AndAlso ii.Height > 0 AndAlso (ii.Width > maxWidth OrElse ii.Height > maxHeight) Then
                Dim scale As Double = Math.Min(maxWidth / ii.Width, maxHeight / ii.Height)
                result.Width = Math.Max(1, CInt(ii.Width * scale))
                result.Height = Math.Max(1, CInt(ii.Height * scale))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Writes a copy of the source image to the destination, scaled to fit within the given
        ''' height and width with its proportions kept.
        ''' </summary>
        Public Shared Sub ResizeImage(ByVal sourceFile As String, ByVal destinationFile As String, ByVal maxHeight As Integer, ByVal maxWidth As Integer)
            ' Streams, not file names: the native image library would not read the backslash paths
            ' that the pages build.
            Using input As System.IO.Stream = System.IO.File.OpenRead(sourceFile), src As System.Drawing.Image = System.Drawing.Image.FromStream(input)
                Dim scale As Double = Math.Min(maxWidth / src.Width, maxHeight / src.Height)
                Using dest As New System.Drawing.Bitmap(src, Math.Max(1, CInt(src.Width * scale)), Math.Max(1, CInt(src.Height * scale))), output As System.IO.Stream = System.IO.File.Create(destinationFile)
                    dest.Save(output, src.RawFormat)
                End Using
            End Using
        End Sub

    End Class

End Namespace
