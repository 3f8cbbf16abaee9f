' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' Maps controls to the button that Enter should press inside them, from
    ''' &lt;mb:DefaultButtonSetting Parent="TextBox1" Button="Button1" /&gt; children. Renders nothing
    ''' itself: it gives each Parent control an onkeypress script that clicks the Button.
    ''' </summary>
    <ParseChildren(True, "DefaultButtonSettings"), PersistChildren(False)> _
    Public Class DefaultButtons
        Inherits Control

        Private _Settings As New System.Collections.Generic.List(Of DefaultButtonSetting)

        <PersistenceMode(PersistenceMode.InnerDefaultProperty)> _
        Public ReadOnly Property DefaultButtonSettings() As System.Collections.Generic.List(Of DefaultButtonSetting)
            Get
                Return _Settings
            End Get
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            For Each s As DefaultButtonSetting In _Settings
                Dim parentControl As IAttributeAccessor = TryCast(NamingContainer.FindControl(s.Parent), IAttributeAccessor)
                Dim button As Control = NamingContainer.FindControl(s.Button)
                If parentControl IsNot Nothing AndAlso button IsNot Nothing Then
                    parentControl.SetAttribute("onkeypress", "if((event.which||event.keyCode)==13){var b=document.getElementById('" & button.ClientID & "');if(b){b.click();return false;}}")
                End If
            Next
        End Sub

    End Class

End Namespace
