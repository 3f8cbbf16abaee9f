Imports System.IO

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Finds and creates the plug-ins installed in a plug-in folder (such as
    ''' plugins\payment\CCProcessors\). A plug-in is installed by a file named *.plugin in the
    ''' folder whose first line is the full name of the plug-in's class; the class is compiled into
    ''' the site (a name qualified with its assembly, "Class, Assembly", may name another assembly in
    ''' the site's bin folder).
    ''' </summary>
    Public Class PlugInLoader

        ''' <summary>
        ''' The plug-ins registered in the folder whose class implements the interface of that full
        ''' name, in file name order. A registration whose class is not found is skipped. A folder
        ''' that does not exist has none.
        ''' </summary>
        Public Shared Function FindPlugIns(ByVal path As String, ByVal interfaceName As String) As AvailablePlugIn()
            Dim found As New System.Collections.Generic.List(Of AvailablePlugIn)
            If Not Directory.Exists(path) Then Return found.ToArray()
            Dim files() As String = Directory.GetFiles(path, "*.plugin")
            Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            For Each f As String In files
                Dim className As String = ReadClassName(f)
                If className.Length = 0 Then Continue For
                Dim t As Type = Type.GetType(className, False)
                If t Is Nothing Then
                    EventLog.LogEvent("PlugInLoader", "Plug-in class " & className & " named by " & f & " was not found.")
                    Continue For
                End If
                If t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetInterface(interfaceName) IsNot Nothing Then
                    found.Add(New AvailablePlugIn(f, className))
                End If
            Next
            Return found.ToArray()
        End Function

        ''' <summary>
        ''' A new instance of the plug-in's class.
        ''' </summary>
        Public Shared Function CreateInstance(ByVal plugin As AvailablePlugIn) As Object
            Return Activator.CreateInstance(Type.GetType(plugin.ClassName, True))
        End Function

        ''' <summary>
        ''' A new instance of the plug-in in the folder with that ComponentID, or Nothing when none
        ''' has it.
        ''' </summary>
        Public Shared Function GetTorriTraPlugin(ByVal path As String, ByVal componentID As String) As TorriTra.IXNOTRO.Interfaces.TorriTraPlugin
            If componentID Is Nothing Then Return Nothing
            For Each p As AvailablePlugIn In FindPlugIns(path, "TorriTra.IXNOTRO.Interfaces.ITorriTraPlugin")
                Dim c As TorriTra.IXNOTRO.Interfaces.TorriTraPlugin = TryCast(CreateInstance(p), TorriTra.IXNOTRO.Interfaces.TorriTraPlugin)
                If c IsNot Nothing AndAlso c.ComponentID = componentID Then Return c
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The first non-blank line of the registration file, trimmed.
        ''' </summary>
        Private Shared Function ReadClassName(ByVal fileName As String) As String
            For Each line As String In File.ReadAllLines(fileName)
                If line.Trim().Length > 0 Then Return line.Trim()
            Next
            Return ""
        End Function

    End Class

End Namespace
