Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core.CatalogServices

    ''' <summary>
    ''' Stock levels of the catalog's products.
    ''' </summary>
    Public Class ProductInventory

        ''' <summary>
        ''' Mails the list of products whose available quantity has fallen to their low stock notice
        ''' level. False when the mail could not be sent.
        ''' </summary>
        Public Shared Function EmailLowStockReport(ByVal recipientEmail As String) As Boolean
            Dim dt As DataTable = Db.GetTable("SELECT SKU, ProductName, InventoryAvailableQty FROM bvc_Product WHERE InventoryAvailableQty <= InventoryLowStockNotice ORDER BY ProductName")
            Dim body As New System.Text.StringBuilder("Products low in stock:" & vbCrLf)
            For Each r As DataRow In dt.Rows
                body.Append(r("SKU")).Append(" ").Append(r("ProductName")).Append(": ").Append(r("InventoryAvailableQty")).Append(vbCrLf)
            Next
            Try
                Dim sender As String = If(WebAppSettings.ContactEmail.Trim.Length > 0, WebAppSettings.ContactEmail, recipientEmail)
                Dim m As New System.Net.Mail.MailMessage(sender, recipientEmail, WebAppSettings.SiteName & " Low Stock Report", body.ToString)
                Call New System.Net.Mail.SmtpClient().Send(m)
                Return True
            Catch ex As Exception
                EventLog.LogEvent(ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
