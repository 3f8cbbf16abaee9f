Namespace TorriTra.IXNOTRO.Core

    Partial Public Class ShippingServices

        ''' <summary>
        ''' A link to the store's tracking page (Track.aspx) for the tracking number, for packages
        ''' that go by US Postal Service (300s of Shipping.ShippingMethodType2), UPS (200s) or FedEx
        ''' (100s), the carriers the tracking page knows; for other carriers the number alone. The
        ''' number is HTML-encoded.
        ''' </summary>
        Public Shared Function GenerateTrackingLink(ByVal trackingNumber As String, ByVal shipBy As Interfaces.ShippingMethodType) As String
            Dim trackType As String = ""
            Select Case CInt(shipBy)
                Case 100 To 199
                    trackType = "3"
                Case 200 To 299
                    trackType = "2"
                Case 300 To 399
                    trackType = "1"
            End Select
            Dim text As String = HttpUtility.HtmlEncode(trackingNumber & "")
            If trackType.Length = 0 Then Return text
            Return "<a href=""" & HttpUtility.HtmlAttributeEncode(WebAppSettings.SiteStandardRoot & "Track.aspx?Type=" & trackType & "&Number=" & HttpUtility.UrlEncode(trackingNumber & "")) & """>" & text & "</a>"
        End Function

        ''' <summary>
        ''' The packages of orders.
        ''' </summary>
        Public Class Packages

            ''' <summary>
            ''' The package with this ID, or Nothing. A package made from an order has the order's
            ''' ID (see Shipping.Package.ID).
            ''' </summary>
            Public Shared Function GetPackageByID(ByVal packageID As Integer) As Shipping.Package
                Dim o As Orders.Order = OrderServices.GetExistingOrder(packageID)
                If o Is Nothing Then Return Nothing
                For Each p As Shipping.Package In o.Packages
                    If p.ID = packageID Then Return p
                Next
                Return Nothing
            End Function

        End Class

    End Class

End Namespace
