Namespace TorriTra.WebControls

    ''' <summary>
    ''' The kind of message a WebPageMessage shows; it picks the box's CSS class.
    ''' </summary>
    Public Enum WebPageMessageMode
        Information = 0
        Success = 1
        Failure = 2
        Warning = 3
        Question = 4
    End Enum

End Namespace
