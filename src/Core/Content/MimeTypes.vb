Namespace TorriTra.IXNOTRO.Core.ContentServices

    ''' <summary>
    ''' Content types of files the store sends; its members are reached as
    ''' ContentServices.GetMimeTypeForExtension.
    ''' </summary>
    Public Module MimeTypes

        ''' <summary>
        ''' The content type for a file extension such as ".pdf", application/octet-stream when
        ''' the extension is not known.
        ''' </summary>
        Public Function GetMimeTypeForExtension(ByVal extension As String) As String
            Return System.Web.MimeMapping.GetMimeMapping("file" & extension)
        End Function

    End Module

End Namespace
