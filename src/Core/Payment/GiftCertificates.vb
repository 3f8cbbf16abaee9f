Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.PaymentServices

    ''' <summary>
    ''' The store's gift certificates (bvc_GiftCertificate). A certificate is bought as a cart line
    ''' of product "GIFTCERTIFICATE" (GiftCertificate.aspx) and spent at checkout by its code.
    ''' </summary>
    Partial Public Class GiftCertificates

        Private Const GiftCertificateProductID As String = "GIFTCERTIFICATE"
        Private Const SelectSql As String = "SELECT ID, CertificateID, OrderID, Amount, AmountUsed FROM bvc_GiftCertificate"

        ''' <summary>
        ''' The certificate with that code, or Nothing when there is none.
        ''' </summary>
        Public Shared Function GetCertificate(ByVal certificateID As String) As Payment.GiftCertificate
            Return FromRow(Db.GetRow(SelectSql & " WHERE CertificateID = @p0", certificateID & ""))
        End Function

        ''' <summary>
        ''' Issues a new certificate worth amount for the order with ID orderNumber, under a new
        ''' lower-case code.
        ''' </summary>
        Public Shared Function CreateNew(ByVal amount As Decimal, ByVal orderNumber As Integer) As Payment.GiftCertificate
            Dim gc As New Payment.GiftCertificate
            gc.CertificateID = Guid.NewGuid().ToString("N").Substring(0, 16)
            gc.OrderID = orderNumber
            gc.Amount = amount
            gc.AmountUsed = 0
            gc.ID = Db.Insert("INSERT INTO bvc_GiftCertificate (CertificateID, OrderID, Amount, AmountUsed) VALUES (@p0, @p1, @p2, @p3)", gc.CertificateID, gc.OrderID, gc.Amount, gc.AmountUsed)
            Return gc
        End Function

        ''' <summary>
        ''' Deletes the certificate with that code; False when there is none.
        ''' </summary>
        Public Shared Function DeleteCertificate(ByVal certificateID As String) As Boolean
            Return Db.Execute("DELETE FROM bvc_GiftCertificate WHERE CertificateID = @p0", certificateID & "") > 0
        End Function

        ''' <summary>
        ''' Saves the certificate's order, amount and amount used, found by its code; False when
        ''' there is no certificate with that code.
        ''' </summary>
        Public Shared Function UpdateCertificate(ByRef gc As Payment.GiftCertificate) As Boolean
            Return Db.Execute("UPDATE bvc_GiftCertificate SET OrderID = @p0, Amount = @p1, AmountUsed = @p2 WHERE CertificateID = @p3", gc.OrderID, gc.Amount, gc.AmountUsed, gc.CertificateID & "") > 0
        End Function

        ''' <summary>
        ''' Adds amount to what has been spent of the certificate with that code; False when there
        ''' is none.
        ''' </summary>
        Public Shared Function UpdateAmountUsed(ByVal certificateID As String, ByVal amount As Decimal) As Boolean
            Return Db.Execute("UPDATE bvc_GiftCertificate SET AmountUsed = AmountUsed + @p0 WHERE CertificateID = @p1", amount, certificateID & "") > 0
        End Function

        ''' <summary>
        ''' Issues the certificates the order bought: one per unit of each of its "GIFTCERTIFICATE"
        ''' lines, worth the line's unit price.
        ''' </summary>
        Public Shared Function GenerateGiftCertificatesForOrder(ByRef o As Orders.Order) As Boolean
            For Each r As DataRow In Db.GetTable("SELECT Quantity, BasePrice FROM bvc_LineItem WHERE OrderID = @p0 AND ProductID = @p1 ORDER BY ID", o.ID, GiftCertificateProductID).Rows
                For i As Integer = 1 To CInt(r("Quantity"))
                    CreateNew(CDec(r("BasePrice")), o.ID)
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' The certificates bought by the order. Columns: ID, CertificateID, OrderID, Amount,
        ''' AmountUsed.
        ''' </summary>
        Public Shared Function SelectByOrderID(ByVal orderID As Integer) As DataTable
            Return Db.InDataSet(Db.GetTable(SelectSql & " WHERE OrderID = @p0 ORDER BY ID", orderID))
        End Function

        Private Shared Function FromRow(ByVal r As DataRow) As Payment.GiftCertificate
            If r Is Nothing Then Return Nothing
            Dim gc As New Payment.GiftCertificate
            gc.ID = CInt(r("ID"))
            gc.CertificateID = r("CertificateID") & ""
            gc.OrderID = CInt(r("OrderID"))
            gc.Amount = CDec(r("Amount"))
            gc.AmountUsed = CDec(r("AmountUsed"))
            Return gc
        End Function

    End Class

End Namespace
