Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' A note the store keeps on an order (bvc_OrderNote): what was written and when.
    ''' </summary>
    <Serializable()> Public Class OrderNote
        Public Property ID As Integer
        Public Property OrderID As Integer
        Public Property AuditDate As DateTime = DateTime.Now
        Public Property Note As String = ""
    End Class

End Namespace
