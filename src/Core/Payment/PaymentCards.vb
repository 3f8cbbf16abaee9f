Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.Payment

    ''' <summary>
    ''' The card types the store may accept (bvc_PaymentCard): each has a name, a code (its
    ''' Interfaces.CreditCardType value) and an active flag ("1" accepted, "0" not).
    ''' </summary>
    Public Class PaymentCards

        ''' <summary>
        ''' Every card type, in id order. Columns: id, name, code, active.
        ''' </summary>
        Public Function ToDataTable() As DataTable
            Return Db.GetTable("SELECT ID AS id, Name AS name, Code AS code, Active AS active FROM bvc_PaymentCard ORDER BY ID")
        End Function

        ''' <summary>
        ''' The card types the store accepts (active "1"), in id order. Columns as ToDataTable.
        ''' </summary>
        Public Function ActiveToDataTable() As DataTable
            Return Db.GetTable("SELECT ID AS id, Name AS name, Code AS code, Active AS active FROM bvc_PaymentCard WHERE Active = 1 ORDER BY ID")
        End Function

        ''' <summary>
        ''' Sets whether the card type with that id is accepted: active "1" yes, "0" no.
        ''' </summary>
        Public Sub UpdateMethod(ByVal id As String, ByVal active As String)
            Db.Execute("UPDATE bvc_PaymentCard SET Active = @p1 WHERE ID = @p0", id, active)
        End Sub

    End Class

End Namespace
