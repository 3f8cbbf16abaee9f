Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.PaymentServices

    Partial Public Class GiftCertificates

        ''' <summary>
        ''' Every certificate issued, newest first, for the gift certificate report. Columns: ID,
        ''' CertificateID, OrderID, OrderNumber (of the order that bought it; '' when none), Amount,
        ''' AmountUsed and AmountRemaining.
        ''' </summary>
        Public Shared Function FindAll() As DataTable
            Return Db.InDataSet(Db.GetTable("SELECT g.ID, g.CertificateID, g.OrderID, COALESCE(o.OrderNumber, '') AS OrderNumber, g.Amount, g.AmountUsed, " & _
                "g.Amount - g.AmountUsed AS AmountRemaining FROM bvc_GiftCertificate g LEFT JOIN bvc_Order o ON o.ID = g.OrderID ORDER BY g.ID DESC"))
        End Function

    End Class

End Namespace
