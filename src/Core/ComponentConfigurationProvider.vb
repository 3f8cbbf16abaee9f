Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' The settings of plug-ins, one value per plug-in ComponentID and setting name, kept in
    ''' bvc_ComponentSetting.
    ''' </summary>
    Public Class ComponentConfigurationProvider

        ''' <summary>
        ''' The stored value of the component's setting, or "" when it has none.
        ''' </summary>
        Public Function GetSetting(ByVal componentID As String, ByVal name As String) As String
            Dim v As Object = Db.Scalar("SELECT SettingValue FROM bvc_ComponentSetting WHERE ComponentID = @p0 AND SettingName = @p1", componentID & "", name & "")
            If v Is Nothing Then Return ""
            Return CStr(v)
        End Function

        ''' <summary>
        ''' Stores the component's setting, replacing its old value.
        ''' </summary>
        Public Sub SetSetting(ByVal componentID As String, ByVal name As String, ByVal value As String)
            Db.Execute("INSERT INTO bvc_ComponentSetting (ComponentID, SettingName, SettingValue) VALUES (@p0, @p1, @p2) ON DUPLICATE KEY UPDATE SettingValue = @p2", componentID & "", name & "", value & "")
        End Sub

    End Class

End Namespace
