Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class OrderServices

        ''' <summary>
        ''' Adds the item to the order as a new line, with what became of it (shipped, returned,
        ''' its package and status), and gives it its ID. A line without an adjusted price is
        ''' charged its SitePrice. Unless inventory or strict inventory is disabled, the quantity
        ''' is taken from the product's stock (of its inventory key when the key is not "0"), as
        ''' AddItemToCart does.
        ''' </summary>
        Public Shared Function AddItemToOrder(ByVal item As Orders.OrderItem, ByVal orderID As Integer) As Boolean
            item.OrderID = orderID
            If item.AdjustedSitePrice = 0 Then item.AdjustedSitePrice = item.SitePrice
            item.ID = Db.Insert("INSERT INTO bvc_LineItem (OrderID, ProductID, Quantity, BasePrice, DisplayName, DisplayDescription, InventoryKey, OriginalBasePrice, SitePrice, SiteCost, LineTotal, LineTaxTotal, ShippingCost, Weight, Length, Width, Height, ShipSeparately, NonShipping, DropShipMode, DropShipAddressID, TaxClass, TaxExempt, MinimumQty, ImageURL, GiftWrap, GiftWrapMessage, GiftWrapAllowed, ExtraInformation, " & _
                "QtyShipped, QtyReturned, PackageID, StatusCode, StatusName) " & _
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25, @p26, @p27, @p28, @p29, @p30, @p31, @p32, @p33)", _
                orderID, item.ProductID & "", item.Qty, item.AdjustedSitePrice, item.DisplayName & "", item.DisplayDescription & "", item.InventoryKey & "", item.OriginalBasePrice, item.SitePrice, item.SiteCost, item.LineTotal, item.LineTaxTotal, item.ShippingCost, _
                item.Weight, item.Length, item.Width, item.Height, If(item.ShipSeparately, 1, 0), If(item.NonShipping, 1, 0), CInt(item.DropShipMode), item.DropShipAddressID, item.TaxClass, If(item.TaxExempt, 1, 0), item.MinimumQty, _
                item.ImageURL & "", If(item.GiftWrap, 1, 0), item.GiftWrapMessage & "", If(item.GiftWrapAllowed, 1, 0), item.ExtraInformation.ToXml(), _
                item.QtyShipped, item.QtyReturned, item.PackageID, CInt(item.StatusCode), item.StatusName & "")

            If Not WebAppSettings.DisableInventory AndAlso Not WebAppSettings.DisableStrictInventory Then
                If item.InventoryKey <> "0" Then
                    CatalogServices.ProductInventory.AdjustProductKeyInventory(item.ProductID, item.InventoryKey, -item.Qty)
                Else
                    CatalogServices.ProductInventory.AdjustProductInventory(item.ProductID, -item.Qty)
                End If
            End If

            Db.Execute("UPDATE bvc_Order SET LastUpdated = @p0 WHERE ID = @p1", DateTime.Now, orderID)
            Return item.ID > 0
        End Function

        Partial Public Class OrderItems

            ''' <summary>
            ''' Adds the line to its order (oi.OrderID) as AddItemToOrder does and gives it its ID.
            ''' </summary>
            Public Shared Function CreateNew(ByRef oi As Orders.OrderItem) As Boolean
                Return AddItemToOrder(oi, oi.OrderID)
            End Function

            ''' <summary>
            ''' The statuses an order line can have (OrderItemStatusCode): columns StatusCode and
            ''' StatusName (as the order edit page names it). The table belongs to a DataSet.
            ''' </summary>
            Public Shared Function GetStatusCodes() As DataTable
                Dim dt As New DataTable("OrderItemStatusCodes")
                dt.Columns.Add("StatusCode", GetType(Integer))
                dt.Columns.Add("StatusName", GetType(String))
                dt.Rows.Add(CInt(Orders.OrderItemStatusCode.AwaitingProcessing), "In Process")
                Return Db.InDataSet(dt)
            End Function

            ''' <summary>
            ''' The SKU to show for the line: the SKU of the variant chosen (its BVDISPLAYSKU extra
            ''' information) when it has one, otherwise its product's (the product ID).
            ''' </summary>
            Public Shared Function GetDisplaySKUForItem(ByRef oi As Orders.OrderItem) As String
                If oi Is Nothing Then Return ""
                TakeStoredExtraInformation(oi)
                For Each r As DataRow In oi.ExtraInformation.ExtraInformationDictionary.Rows
                    If (r("Key") & "") = "BVDISPLAYSKU" AndAlso (r("Value") & "").Trim.Length > 0 Then Return r("Value") & ""
                Next
                Return oi.ProductID & ""
            End Function

            ''' <summary>
            ''' Stores the line as it is: its product, quantity, prices, totals, shipping details,
            ''' gift wrapping, extra information and what became of it. False when there is no
            ''' such line.
            ''' </summary>
            Public Shared Function Update(ByRef oi As Orders.OrderItem) As Boolean
                If oi Is Nothing Then Return False
                TakeStoredExtraInformation(oi)
                Return Db.Execute("UPDATE bvc_LineItem SET ProductID = @p0, Quantity = @p1, BasePrice = @p2, DisplayName = @p3, DisplayDescription = @p4, InventoryKey = @p5, OriginalBasePrice = @p6, SitePrice = @p7, SiteCost = @p8, " & _
                    "LineTotal = @p9, LineTaxTotal = @p10, ShippingCost = @p11, Weight = @p12, Length = @p13, Width = @p14, Height = @p15, ShipSeparately = @p16, NonShipping = @p17, DropShipMode = @p18, DropShipAddressID = @p19, " & _
                    "TaxClass = @p20, TaxExempt = @p21, MinimumQty = @p22, ImageURL = @p23, GiftWrap = @p24, GiftWrapMessage = @p25, GiftWrapAllowed = @p26, ExtraInformation = @p27, " & _
                    "QtyShipped = @p28, QtyReturned = @p29, PackageID = @p30, StatusCode = @p31, StatusName = @p32 WHERE ID = @p33", _
                    oi.ProductID & "", oi.Qty, oi.AdjustedSitePrice, oi.DisplayName & "", oi.DisplayDescription & "", oi.InventoryKey & "", oi.OriginalBasePrice, oi.SitePrice, oi.SiteCost, _
                    oi.LineTotal, oi.LineTaxTotal, oi.ShippingCost, oi.Weight, oi.Length, oi.Width, oi.Height, If(oi.ShipSeparately, 1, 0), If(oi.NonShipping, 1, 0), CInt(oi.DropShipMode), oi.DropShipAddressID, _
                    oi.TaxClass, If(oi.TaxExempt, 1, 0), oi.MinimumQty, oi.ImageURL & "", If(oi.GiftWrap, 1, 0), oi.GiftWrapMessage & "", If(oi.GiftWrapAllowed, 1, 0), oi.ExtraInformation.ToXml(), _
                    oi.QtyShipped, oi.QtyReturned, oi.PackageID, CInt(oi.StatusCode), oi.StatusName & "", oi.ID) > 0
            End Function

            ''' <summary>
            ''' Fills the line's extra information from its XML (as ToXml writes it).
            ''' </summary>
            Friend Shared Sub ReadExtraInformation(ByVal oi As Orders.OrderItem, ByVal xml As String)
                If xml.Length = 0 Then Return
                Dim doc As New System.Xml.XmlDocument
                doc.LoadXml(xml)
                For Each node As System.Xml.XmlElement In doc.SelectNodes("/ExtraInformation/Item")
                    oi.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow(node.GetAttribute("Key"), node.GetAttribute("Value"))
                Next
            End Sub

            ''' <summary>
            ''' A stored line that comes without its extra information (a web service client gets
            ''' none, the table not being serialized) takes the stored one.
            ''' </summary>
            Private Shared Sub TakeStoredExtraInformation(ByVal oi As Orders.OrderItem)
                If oi.ID > 0 AndAlso oi.ExtraInformation.ExtraInformationDictionary.Rows.Count = 0 Then
                    ReadExtraInformation(oi, Db.Scalar("SELECT ExtraInformation FROM bvc_LineItem WHERE ID = @p0", oi.ID) & "")
                End If
            End Sub

            ''' <summary>
            ''' Stores what became of the line: shipped and returned quantities, package and status.
            ''' </summary>
            Friend Shared Sub SaveStatus(ByVal oi As Orders.OrderItem)
                Db.Execute("UPDATE bvc_LineItem SET QtyShipped = @p0, QtyReturned = @p1, PackageID = @p2, StatusCode = @p3, StatusName = @p4 WHERE ID = @p5", _
                    oi.QtyShipped, oi.QtyReturned, oi.PackageID, CInt(oi.StatusCode), oi.StatusName & "", oi.ID)
            End Sub

            ''' <summary>
            ''' Reads the line's returned quantity and status from its bvc_LineItem row (its shipped
            ''' quantity and package are read beside its other fields).
            ''' </summary>
            Friend Shared Sub ReadStatus(ByVal oi As Orders.OrderItem, ByVal r As DataRow)
                oi.QtyReturned = CInt(r("QtyReturned"))
                oi.StatusCode = CType(CInt(r("StatusCode")), Orders.OrderItemStatusCode)
                oi.StatusName = r("StatusName") & ""
            End Sub

        End Class

    End Class

End Namespace
