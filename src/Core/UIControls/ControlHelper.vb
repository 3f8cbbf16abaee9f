Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' HTML pieces the store's display controls share.
    ''' </summary>
    Friend Class ControlHelper

        ''' <summary>
        ''' A site-relative URL made absolute under the store's root, so it works from any folder;
        ''' full and root-based URLs are returned as they are.
        ''' </summary>
        Public Shared Function SiteUrl(ByVal url As String) As String
            If url.Contains("://") OrElse url.StartsWith("/") Then Return url
            Return WebAppSettings.SiteStandardRoot & url
        End Function

        ''' <summary>
        ''' An img tag for the image (the blank placeholder when there is none), held within the
        ''' store's tiny or small image size.
        ''' </summary>
        Public Shared Function ImageTag(ByVal url As String, ByVal alt As String, ByVal tiny As Boolean) As String
            Dim w As Integer = If(tiny, WebAppSettings.ImagesTinyWidth, WebAppSettings.ImagesSmallWidth)
            Dim h As Integer = If(tiny, WebAppSettings.ImagesTinyHeight, WebAppSettings.ImagesSmallHeight)
            Dim style As String = ""
            If w > 0 Then style &= "max-width:" & w & "px;"
            If h > 0 Then style &= "max-height:" & h & "px;"
            If style.Length > 0 Then style = " style=""" & style & """"
            Return "<img src=""" & HttpUtility.HtmlAttributeEncode(SiteUrl(ImageHelper.GetValidImage(url))) & """ border=""0"" alt=""" & HttpUtility.HtmlAttributeEncode(alt) & """" & style & ">"
        End Function

    End Class

End Namespace
