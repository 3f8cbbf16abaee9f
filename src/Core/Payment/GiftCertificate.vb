Namespace TorriTra.IXNOTRO.Core.Payment

    ''' <summary>
    ''' A gift certificate (bvc_GiftCertificate): its code (CertificateID, lower case, what the
    ''' shopper types at checkout), the order that bought it, its value and how much of it has
    ''' been spent.
    ''' </summary>
    <Serializable()> Public Class GiftCertificate
        Public Property ID As Integer
        ''' <summary>The certificate's code, in lower case.</summary>
        Public Property CertificateID As String = ""
        ''' <summary>The order (bvc_Order.ID) that bought the certificate; 0 when none.</summary>
        Public Property OrderID As Integer
        ''' <summary>The certificate's value.</summary>
        Public Property Amount As Decimal
        ''' <summary>How much of the value has been spent.</summary>
        Public Property AmountUsed As Decimal

        ''' <summary>
        ''' The balance left to spend: Amount less AmountUsed.
        ''' </summary>
        Public ReadOnly Property AmountRemaining() As Decimal
            Get
                Return Amount - AmountUsed
            End Get
        End Property
    End Class

End Namespace
