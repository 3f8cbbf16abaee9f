Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' A store plug-in (for example a card processor) that PlugInLoader finds in a plug-in folder
    ''' by this interface's full name.
    ''' </summary>
    Public Interface ITorriTraPlugin

        ''' <summary>
        ''' The plug-in's own ID; this is what a setting such as WebAppSettings.CCProcessorID stores.
        ''' </summary>
        ReadOnly Property ComponentID() As String

        ''' <summary>
        ''' The name shown to the administrator.
        ''' </summary>
        ReadOnly Property DisplayName() As String

        ReadOnly Property Author() As String

        ''' <summary>
        ''' The file name of the assembly that holds the plug-in; the editor page reads its version
        ''' from that file in the plug-in folder.
        ''' </summary>
        ReadOnly Property AssemblyFileName() As String

        ''' <summary>
        ''' Gives the plug-in the page its editor goes on and the store of its settings. True when
        ''' the plug-in has an editor to show.
        ''' </summary>
        Function Configure(ByVal page As System.Web.UI.Page, ByVal config As TorriTra.IXNOTRO.Core.ComponentConfigurationProvider) As Boolean

        ''' <summary>
        ''' The control that edits the plug-in's settings (it implements ITorriTraPluginEditor). Call
        ''' Configure first.
        ''' </summary>
        ReadOnly Property Editor() As System.Web.UI.Control

    End Interface

End Namespace
