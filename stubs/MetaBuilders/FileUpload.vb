' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' A file input. FileName is the uploaded file's name without its client path ("" when no
    ''' file came), PostedFile the upload itself (PostedFile.SaveAs stores it). The framework's
    ''' FileUpload does this work, and also switches the form to multipart/form-data.
    ''' </summary>
    Public Class FileUpload
        Inherits System.Web.UI.WebControls.FileUpload
    End Class

End Namespace
