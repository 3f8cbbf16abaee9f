Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' The settings editor of a plug-in, as the plug-in editor page shows it.
    ''' </summary>
    Public Interface ITorriTraPluginEditor

        ''' <summary>
        ''' Raised after the editor has stored the settings.
        ''' </summary>
        Event SettingsSaved As EventHandler

        ''' <summary>
        ''' Raised when the administrator leaves the editor without saving.
        ''' </summary>
        Event SettingsCanceled As EventHandler

        ''' <summary>
        ''' Fills the editor's fields from the stored settings. False when that failed.
        ''' </summary>
        Function Populate() As Boolean

    End Interface

End Namespace
