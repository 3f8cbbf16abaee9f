Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Taxes

    ''' <summary>
    ''' A tax class products are put in (bvc_TaxClass), so that tax rates can apply to some kinds
    ''' of items only.
    ''' </summary>
    Public Class TaxClass
        Public Property ID As Integer
        Public Property DisplayName As String = ""

        ''' <summary>
        ''' Fills this object from the stored tax class with the id. False when none has it.
        ''' </summary>
        Public Function Load(ByVal id As Integer) As Boolean
            Dim r As DataRow = Db.GetRow("SELECT ID, DisplayName FROM bvc_TaxClass WHERE ID = @p0", id)
            If r Is Nothing Then Return False
            Me.ID = CInt(r("ID"))
            Me.DisplayName = r("DisplayName") & ""
            Return True
        End Function

    End Class

End Namespace
