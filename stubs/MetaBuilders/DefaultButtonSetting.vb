' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' One entry of a DefaultButtons control: pressing Enter inside the control whose ID is Parent
    ''' (a text box or a panel) presses the button whose ID is Button. Both IDs are looked up in the
    ''' DefaultButtons control's naming container.
    ''' </summary>
    Public Class DefaultButtonSetting

        Private _Parent As String = ""
        Private _Button As String = ""

        Public Property Parent() As String
            Get
                Return _Parent
            End Get
            Set(ByVal value As String)
                _Parent = value
            End Set
        End Property

        Public Property Button() As String
            Get
                Return _Button
            End Get
            Set(ByVal value As String)
                _Button = value
            End Set
        End Property

    End Class

End Namespace
