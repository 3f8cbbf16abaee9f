Namespace TorriTra.WebControls

    ''' <summary>
    ''' A DropDownList that can select an item by its value.
    ''' </summary>
    Public Class SelectDropDownList
        Inherits DropDownList

        ''' <summary>
        ''' Selects the first item whose value equals the given one (compared as text, so numbers and
        ''' enum values work). When no item has that value the selection is left as it was, so the
        ''' list must be filled first.
        ''' </summary>
        Public Sub SelectByValue(ByVal value As String)
            For i As Integer = 0 To Items.Count - 1
                If Items(i).Value = value Then
                    SelectedIndex = i
                    Exit Sub
                End If
            Next
        End Sub

    End Class

End Namespace
