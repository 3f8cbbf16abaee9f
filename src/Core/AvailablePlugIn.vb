Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' A plug-in that PlugInLoader found in a plug-in folder: the file there that registers it and
    ''' the full name of its class.
    ''' </summary>
    Public Class AvailablePlugIn

        Private _FileName As String = ""
        Private _ClassName As String = ""

        Public Sub New(ByVal fileName As String, ByVal className As String)
            _FileName = fileName
            _ClassName = className
        End Sub

        ''' <summary>
        ''' The full path of the registration file in the plug-in folder.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return _FileName
            End Get
        End Property

        ''' <summary>
        ''' The plug-in's class, as the registration file names it.
        ''' </summary>
        Public ReadOnly Property ClassName() As String
            Get
                Return _ClassName
            End Get
        End Property

    End Class

End Namespace
