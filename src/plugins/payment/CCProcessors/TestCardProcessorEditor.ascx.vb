' STAND-IN: the settings editor of the test credit-card processor (TestCardProcessor.vb), shown by
' the processor editor page.

Namespace TorriTra.IXNOTRO.Plugins.CCProcessors

    ''' <summary>
    ''' Edits the test card processor's settings.
    ''' </summary>
    Public Class TestCardProcessorEditor
        Inherits System.Web.UI.UserControl
        Implements TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor

        Protected WithEvents DeclineMessageField As System.Web.UI.WebControls.TextBox
        Protected WithEvents btnSave As System.Web.UI.WebControls.Button
        Protected WithEvents btnCancel As System.Web.UI.WebControls.Button

        ''' <summary>
        ''' Populate and btnSave_Click both read the processor through the Processor property, so
        ''' the host must assign it before either of them runs.
        ''' </summary>
        Private _Processor As TestCardProcessor

        ''' <summary>
        ''' The host page subscribes to these two events to learn when the editor is done:
        ''' SettingsSaved after a save and SettingsCanceled after a cancel.
        ''' </summary>
        Public Event SettingsSaved As EventHandler Implements TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor.SettingsSaved
        Public Event SettingsCanceled As EventHandler Implements TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor.SettingsCanceled

        ''' <summary>
        ''' The processor whose settings are edited.
        ''' </summary>
        Public Property Processor() As TestCardProcessor
            Get
                Return _Processor
            End Get
            Set(ByVal value As TestCardProcessor)
                _Processor = value
            End Set
        End Property

        ''' <summary>
        ''' Fills the fields from the stored settings.
        ''' </summary>
        Public Function Populate() As Boolean Implements TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor.Populate
            ' Any exception thrown while reading the setting is logged and turned into False, so
            ' it does not reach the page.
            Try
                DeclineMessageField.Text = Processor.GetSetting("DeclineMessage")
                Return True
            Catch ex As Exception
                TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
            ' The text is trimmed before it is stored. SettingsSaved is raised only after
            ' SetSetting returns, so if SetSetting throws, no event is raised.
            Processor.SetSetting("DeclineMessage", DeclineMessageField.Text.Trim)
            RaiseEvent SettingsSaved(Me, EventArgs.Empty)
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            ' Cancel writes nothing back, and the stored settings keep their earlier values.
            RaiseEvent SettingsCanceled(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
