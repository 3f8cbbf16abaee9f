Namespace TorriTra.IXNOTRO.Interfaces

    ''' <summary>
    ''' Base class of store plug-ins: keeps the page and the settings store given by Configure and
    ''' reads and writes the plug-in's settings under its ComponentID.
    ''' </summary>
    Public MustInherit Class TorriTraPlugin
        Implements ITorriTraPlugin

        Private _Page As System.Web.UI.Page
        Private _Config As TorriTra.IXNOTRO.Core.ComponentConfigurationProvider

        Public MustOverride ReadOnly Property ComponentID() As String Implements ITorriTraPlugin.ComponentID

        Public MustOverride ReadOnly Property DisplayName() As String Implements ITorriTraPlugin.DisplayName

        Public Overridable ReadOnly Property Author() As String Implements ITorriTraPlugin.Author
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The file name of the assembly the plug-in's class is compiled into.
        ''' </summary>
        Public Overridable ReadOnly Property AssemblyFileName() As String Implements ITorriTraPlugin.AssemblyFileName
            Get
                Return System.IO.Path.GetFileName(Me.GetType().Assembly.Location)
            End Get
        End Property

        ''' <summary>
        ''' Keeps the page and the settings store. True when the plug-in has an editor: a plug-in
        ''' with one overrides this, calls it and answers True; the base class has none.
        ''' </summary>
        Public Overridable Function Configure(ByVal page As System.Web.UI.Page, ByVal config As TorriTra.IXNOTRO.Core.ComponentConfigurationProvider) As Boolean Implements ITorriTraPlugin.Configure
            _Page = page
            _Config = config
            Return False
        End Function

        ''' <summary>
        ''' The settings editor; Nothing for a plug-in without one.
        ''' </summary>
        Public Overridable ReadOnly Property Editor() As System.Web.UI.Control Implements ITorriTraPlugin.Editor
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The page given by Configure.
        ''' </summary>
        Protected ReadOnly Property Page() As System.Web.UI.Page
            Get
                Return _Page
            End Get
        End Property

        ''' <summary>
        ''' The settings store given by Configure, or a new one when Configure was not called.
        ''' </summary>
        Protected ReadOnly Property Config() As TorriTra.IXNOTRO.Core.ComponentConfigurationProvider
            Get
                If _Config Is Nothing Then _Config = New TorriTra.IXNOTRO.Core.ComponentConfigurationProvider
                Return _Config
            End Get
        End Property

        ''' <summary>
        ''' The stored value of one of this plug-in's settings, or "" when it has none.
        ''' </summary>
        Public Function GetSetting(ByVal name As String) As String
            Return Config.GetSetting(ComponentID, name)
        End Function

        ''' <summary>
        ''' Stores one of this plug-in's settings.
        ''' </summary>
        Public Sub SetSetting(ByVal name As String, ByVal value As String)
            Config.SetSetting(ComponentID, name, value)
        End Sub

    End Class

End Namespace
