Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Orders

Namespace TorriTra.IXNOTRO.Core

    ''' <summary>
    ''' Mail about orders: the order update message to the customer, the receipt to store staff
    ''' and the notices to drop shippers.
    ''' </summary>
    Partial Public Class MailServices

        ''' <summary>
        ''' Mails the customer (the order's UserName, an e-mail address) about the order. The
        ''' StatusUpdate message is the store's order update message (policy
        ''' OrderUpdateEmailMessage, from OrderUpdateFrom or else ContactEmail, subject
        ''' OrderUpdateSubject, HTML with OrderUpdateInHTML). Its tags [[firstname]],
        ''' [[lastname]], [[ordernumber]], [[orderdate]], [[orderstatus]], [[grandtotal]],
        ''' [[sitename]] and [[homepage]] take the order's values; [[items]] takes the items
        ''' section once per line (its tags [[sku]], [[name]], [[description]], [[qty]],
        ''' [[qtyshipped]], [[price]], [[linetotal]]); [[downloads]] takes the downloadable items
        ''' section (its tag [[downloadlink]]) when the order has files to download. False when
        ''' the message could not be sent.
        ''' </summary>
        Public Shared Function EmailOrder(ByVal o As Order, ByVal emailType As OrderEmailType) As Boolean
            Dim m As System.Web.Mail.MailMessage = GetOrderEmail(o, emailType)
            If m Is Nothing Then Return False
            Return SendMail(m)
        End Function

        ''' <summary>
        ''' The message EmailOrder sends, its templates filled with the order's values; Nothing
        ''' when the order has no e-mail address.
        ''' </summary>
        Public Shared Function GetOrderEmail(ByVal o As Order, ByVal emailType As OrderEmailType) As System.Web.Mail.MailMessage
            If o Is Nothing OrElse (o.UserName & "").Trim.Length = 0 Then Return Nothing
            Dim html As Boolean = WebAppSettings.OrderUpdateInHTML

            Dim body As String = FillOrderTemplate(o, html, Content.PolicyTypes.OrderUpdateEmailMessage, Content.PolicyTypes.OrderUpdateEmailMessage_ItemsSection, Content.PolicyTypes.OrderUpdateEmailMessage_DownloadableItemSection)

            Dim m As New System.Web.Mail.MailMessage
            m.From = WebAppSettings.OrderUpdateFrom
            If (m.From & "").Trim.Length = 0 Then m.From = WebAppSettings.ContactEmail
            m.To = o.UserName
            m.Subject = ReplaceOrderTags(WebAppSettings.OrderUpdateSubject, o, False)
            m.Body = body
            If html Then
                m.BodyFormat = System.Web.Mail.MailFormat.Html
            Else
                m.BodyFormat = System.Web.Mail.MailFormat.Text
            End If
            Return m
        End Function

        ''' <summary>
        ''' Mails store staff (EmailMerchantAddress) the admin order receipt of the placed order:
        ''' policy AdminOrderReceiptMessage with the tags of EmailOrder, [[items]] taking
        ''' AdminOrderItemList once per line and [[downloads]] AdminOrderDownloadList when the order
        ''' has files to download; from AdminOrderReceiptFrom (or else EmailMerchantAddress), subject
        ''' AdminOrderReceiptSubject, HTML with AdminOrderReceiptInHtml. False when it could not be
        ''' sent.
        ''' </summary>
        Public Shared Function EmailMerchantReceipt(ByVal o As Order) As Boolean
            If o Is Nothing Then Return False
            Dim html As Boolean = WebAppSettings.AdminOrderReceiptInHtml
            Dim m As New System.Web.Mail.MailMessage
            m.From = WebAppSettings.AdminOrderReceiptFrom
            If (m.From & "").Trim.Length = 0 Then m.From = WebAppSettings.EmailMerchantAddress
            m.To = WebAppSettings.EmailMerchantAddress
            m.Subject = ReplaceOrderTags(WebAppSettings.AdminOrderReceiptSubject, o, False)
            m.Body = FillOrderTemplate(o, html, Content.PolicyTypes.AdminOrderReceiptMessage, Content.PolicyTypes.AdminOrderItemList, Content.PolicyTypes.AdminOrderDownloadList)
            m.BodyFormat = If(html, System.Web.Mail.MailFormat.Html, System.Web.Mail.MailFormat.Text)
            Return SendMail(m)
        End Function

        ''' <summary>
        ''' The message policy filled with the order's values: its order tags, [[items]] (the item
        ''' policy once per line) and [[downloads]] (the download policy when the order has a
        ''' download key).
        ''' </summary>
        Private Shared Function FillOrderTemplate(ByVal o As Order, ByVal html As Boolean, ByVal message As Content.PolicyTypes, ByVal itemList As Content.PolicyTypes, ByVal downloadList As Content.PolicyTypes) As String
            Dim items As New System.Text.StringBuilder
            Dim itemSection As String = ContentServices.Policies.GetDescriptionOnlyByType(itemList)
            For Each item As OrderItem In o.Items
                Dim s As String = itemSection
                s = s.Replace("[[sku]]", Encode(OrderServices.OrderItems.GetDisplaySKUForItem(item), html))
                s = s.Replace("[[name]]", Encode(item.DisplayName, html))
                s = s.Replace("[[description]]", item.DisplayDescription & "")
                s = s.Replace("[[qty]]", CStr(item.Qty))
                s = s.Replace("[[qtyshipped]]", CStr(item.QtyShipped))
                s = s.Replace("[[price]]", String.Format("{0:c}", item.AdjustedSitePrice))
                s = s.Replace("[[linetotal]]", String.Format("{0:c}", item.LineTotal))
                items.Append(s)
            Next

            Dim downloads As String = ""
            If (o.DownloadKey & "").Length > 0 Then
                downloads = ContentServices.Policies.GetDescriptionOnlyByType(downloadList)
                downloads = downloads.Replace("[[downloadlink]]", WebAppSettings.SiteStandardRoot & "downloadFiles.aspx?key=" & HttpUtility.UrlEncode(o.DownloadKey))
            End If

            Dim body As String = ContentServices.Policies.GetDescriptionOnlyByType(message)
            body = ReplaceOrderTags(body, o, html)
            body = body.Replace("[[items]]", items.ToString)
            Return body.Replace("[[downloads]]", downloads)
        End Function

        Private Shared Function ReplaceOrderTags(ByVal text As String, ByVal o As Order, ByVal html As Boolean) As String
            Dim s As String = text & ""
            s = s.Replace("[[firstname]]", Encode(o.BillingAddress.FirstName, html))
            s = s.Replace("[[lastname]]", Encode(o.BillingAddress.LastName, html))
            s = s.Replace("[[ordernumber]]", Encode(o.CompletedOrderID, html))
            s = s.Replace("[[orderdate]]", CStr(o.TimeOfOrder))
            s = s.Replace("[[orderstatus]]", OrderServices.TranslateOrderCodesToFriendlyName(o.StatusCode, o.PaymentStatus, o.ShippingStatus))
            s = s.Replace("[[grandtotal]]", String.Format("{0:c}", o.GrandTotal))
            s = s.Replace("[[sitename]]", Encode(WebAppSettings.SiteName, html))
            s = s.Replace("[[homepage]]", WebAppSettings.SiteStandardRoot)
            Return s
        End Function

        Private Shared Function Encode(ByVal text As String, ByVal html As Boolean) As String
            If html Then Return HttpUtility.HtmlEncode(text & "")
            Return text & ""
        End Function

        ''' <summary>
        ''' Mails each drop shipper of the order (the vendor or manufacturer that ships a line, by
        ''' the line's DropShipMode and DropShipAddressID) a notice of the lines it is to ship and
        ''' the address to ship them to, from ContactEmail. True when there was at least one notice
        ''' and each was sent; False when the order has no drop-shipped lines, or a drop shipper
        ''' has no e-mail address or its notice could not be sent.
        ''' </summary>
        Public Shared Function SendDropShipperNotices(ByVal o As Order) As Boolean
            If o Is Nothing Then Return False
            Dim shippers As New System.Collections.Generic.Dictionary(Of String, ArrayList)
            For Each item As OrderItem In o.Items
                If item.DropShipMode = Catalog.ProductDropShipMode.Vendor OrElse item.DropShipMode = Catalog.ProductDropShipMode.Manufacturer Then
                    Dim key As String = CInt(item.DropShipMode) & ":" & item.DropShipAddressID
                    If Not shippers.ContainsKey(key) Then shippers(key) = New ArrayList
                    shippers(key).Add(item)
                End If
            Next
            If shippers.Count = 0 Then Return False

            Dim allSent As Boolean = True
            For Each key As String In shippers.Keys
                Dim lines As ArrayList = shippers(key)
                Dim first As OrderItem = CType(lines(0), OrderItem)
                Dim table As String = "bvc_Vendor"
                If first.DropShipMode = Catalog.ProductDropShipMode.Manufacturer Then table = "bvc_Manufacturer"
                Dim r As DataRow = Db.GetRow("SELECT DisplayName, EmailAddress FROM " & table & " WHERE ID = @p0", first.DropShipAddressID)
                If r Is Nothing OrElse (r("EmailAddress") & "").Trim.Length = 0 Then
                    allSent = False
                Else
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("Please ship the following items of order " & HttpUtility.HtmlEncode(o.CompletedOrderID) & " from " & HttpUtility.HtmlEncode(WebAppSettings.SiteName) & ".<br><br>")
                    sb.Append("Ship to:<br>" & ContactServices.Addresses.ToHtmlString(o.ShippingAddress) & "<br><br>")
                    sb.Append("<table border=""1"" cellspacing=""0"" cellpadding=""3""><tr><th>SKU</th><th>Item</th><th>Quantity</th></tr>")
                    For Each item As OrderItem In lines
                        sb.Append("<tr><td>" & HttpUtility.HtmlEncode(OrderServices.OrderItems.GetDisplaySKUForItem(item)) & "</td><td>" & HttpUtility.HtmlEncode(item.DisplayName) & item.DisplayDescription & "</td><td>" & item.Qty & "</td></tr>")
                    Next
                    sb.Append("</table>")
                    Dim m As New System.Web.Mail.MailMessage
                    m.From = WebAppSettings.ContactEmail
                    m.To = (r("EmailAddress") & "").Trim
                    m.Subject = "Drop Ship Notice for Order " & o.CompletedOrderID
                    m.Body = sb.ToString
                    m.BodyFormat = System.Web.Mail.MailFormat.Html
                    If Not SendMail(m) Then allSent = False
                End If
            Next
            Return allSent
        End Function

    End Class

End Namespace
