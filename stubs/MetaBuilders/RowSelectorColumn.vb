' A small stand-in for the third-party MetaBuilders control of this name, written from its callers.

Namespace MetaBuilders.WebControls

    ''' <summary>
    ''' A DataGrid column with a check box in each row, to select rows. SelectedIndexes gives the
    ''' positions (in the grid's Items, i.e. on the current page) of the checked rows. With
    ''' AllowSelectAll the header holds a check box that checks or clears every row.
    ''' </summary>
    Public Class RowSelectorColumn
        Inherits DataGridColumn

        Private Const CheckBoxID As String = "RowSelector"

        Public Property AllowSelectAll() As Boolean
            Get
                Return ViewState("AllowSelectAll") IsNot Nothing AndAlso CBool(ViewState("AllowSelectAll"))
            End Get
            Set(ByVal value As Boolean)
                ViewState("AllowSelectAll") = value
            End Set
        End Property

        Public Overrides Sub InitializeCell(ByVal cell As TableCell, ByVal columnIndex As Integer, ByVal itemType As ListItemType)
            MyBase.InitializeCell(cell, columnIndex, itemType)
            Select Case itemType
                Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.SelectedItem, ListItemType.EditItem
                    Dim box As New CheckBox
                    box.ID = CheckBoxID
                    cell.Controls.Add(box)
                Case ListItemType.Header
                    If AllowSelectAll Then
                        ' A plain input with no name: it only ticks the rows and is never posted back.
                        cell.Controls.Add(New LiteralControl("<input type=""checkbox"" onclick=""var t=this;while(t&&t.tagName!='TABLE')t=t.parentNode;var l=t?t.getElementsByTagName('input'):[];" & _
                            "for(var i=0;i<l.length;i++){if(l[i].type=='checkbox'&&/" & CheckBoxID & "$/.test(l[i].name))l[i].checked=this.checked;}"" />"))
                    End If
            End Select
        End Sub

        ''' <summary>The Items positions of the checked rows, in order; empty when none is checked.</summary>
        Public ReadOnly Property SelectedIndexes() As Integer()
            Get
                Dim found As New System.Collections.Generic.List(Of Integer)
                If Owner IsNot Nothing Then
                    For i As Integer = 0 To Owner.Items.Count - 1
                        Dim box As CheckBox = TryCast(Owner.Items(i).FindControl(CheckBoxID), CheckBox)
                        If box IsNot Nothing AndAlso box.Checked Then found.Add(i)
                    Next
                End If
                Return found.ToArray()
            End Get
        End Property

    End Class

End Namespace
