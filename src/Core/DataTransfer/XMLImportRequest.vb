Namespace TorriTra.IXNOTRO.Core.DataTransfer

    ''' <summary>
    ''' What DataTransferServices.ImportXML reads: XML text in the form ExportXML writes.
    ''' </summary>
    <Serializable()> Public Class XMLImportRequest
        Public Property XML As String = ""
    End Class

End Namespace
