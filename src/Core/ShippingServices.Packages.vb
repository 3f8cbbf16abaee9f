Imports TorriTra.IXNOTRO.DataLayer

Namespace TorriTra.IXNOTRO.Core

    Partial Public Class ShippingServices

        ''' <summary>
        ''' A link to the store's tracking page (Track.aspx) for the tracking number, for packages
        ''' that go by US Postal Service (300s of Shipping.ShippingMethodType2), UPS (2200s) or FedEx
        ''' (100s), the carriers the tracking page knows; for other carriers the number alone. The
        ''' number is HTML-encoded.
        ''' </summary>
        Public Shared Function GenerateTrackingLink(ByVal trackingNumber As String, ByVal shipBy As Interfaces.ShippingMethodType) As String
            Dim trackType As String = ""
            Select Case CInt(shipBy)
                Case 100 To 199
                    trackType = "3"
                Case 2200 To 2299
                    trackType = "2"
                Case 300 To 399
                    trackType = "1"
            End Select
            Dim text As String = HttpUtility.HtmlEncode(trackingNumber & "")
            If trackType.Length = 0 Then Return text
            Return "<a href=""" & HttpUtility.HtmlAttributeEncode(WebAppSettings.SiteStandardRoot & "Track.aspx?Type=" & trackType & "&Number=" & HttpUtility.UrlEncode(trackingNumber & "")) & """>" & text & "</a>"
        End Function

        ''' <summary>
        ''' The packages of orders (bvc_OrderPackage). An order with none stored ships in the one
        ''' package made from it (Order.GeneratePackages), whose ID is the order's ID made
        ''' negative; storing that package (Update, or adding another package to the order) makes
        ''' it a stored one. A line that ships is in the package its PackageID names; a line whose
        ''' PackageID names no package of its order is in the order's first package.
        ''' </summary>
        Public Class Packages

            ''' <summary>
            ''' The package with this ID, or Nothing: a stored package, or for a negative ID the
            ''' package made from the order with that ID while the order has none stored.
            ''' </summary>
            Public Shared Function GetPackageByID(ByVal packageID As Integer) As Shipping.Package
                If packageID > 0 Then
                    Dim r As DataRow = Db.GetRow("SELECT * FROM bvc_OrderPackage WHERE ID = @p0", packageID)
                    If r Is Nothing Then Return Nothing
                    Return FromRow(r)
                End If
                If packageID < 0 Then
                    Dim o As Orders.Order = OrderServices.GetExistingOrder(-packageID)
                    If o Is Nothing Then Return Nothing
                    For Each p As Shipping.Package In o.Packages
                        If p.ID = packageID Then Return p
                    Next
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' The order lines (OrderItems) in the package with this ID, oldest first; empty when
            ''' there is no such package.
            ''' </summary>
            Public Shared Function GetItemsForPackage(ByVal packageID As Integer) As ArrayList
                Dim p As Shipping.Package = GetPackageByID(packageID)
                If p Is Nothing Then Return New ArrayList
                Dim o As Orders.Order = OrderServices.GetExistingOrder(p.OrderID)
                If o Is Nothing Then Return New ArrayList
                Return ItemsInPackage(o, packageID)
            End Function

            ''' <summary>
            ''' Stores the package as a new package of the order and gives it its ID; the package
            ''' made from the order, while it has none stored, is stored first, so that it keeps
            ''' the order's lines. False when there is no such order.
            ''' </summary>
            Public Shared Function AddPackageToOrder(ByVal orderID As Integer, ByRef p As Shipping.Package) As Boolean
                If p Is Nothing Then Return False
                Dim o As Orders.Order = OrderServices.GetExistingOrder(orderID)
                If o Is Nothing Then Return False
                For Each existing As Shipping.Package In o.Packages
                    If existing.ID < 0 AndAlso existing.ID <> p.ID Then Insert(existing, orderID)
                Next
                Insert(p, orderID)
                Return p.ID > 0
            End Function

            ''' <summary>
            ''' Deletes the package if it is one of the order's stored packages; its lines go back
            ''' to the order's first package. False when the order has no such package.
            ''' </summary>
            Public Shared Function RemovePackageFromOrder(ByVal orderID As Integer, ByRef p As Shipping.Package) As Boolean
                If p Is Nothing OrElse p.ID <= 0 Then Return False
                If Db.Execute("DELETE FROM bvc_OrderPackage WHERE ID = @p0 AND OrderID = @p1", p.ID, orderID) = 0 Then Return False
                Db.Execute("UPDATE bvc_LineItem SET PackageID = 0 WHERE OrderID = @p0 AND PackageID = @p1", orderID, p.ID)
                Return True
            End Function

            ''' <summary>
            ''' Stores the package's address, method, charge, carrier service, tracking number, ship
            ''' date and dimensions. The package made from an order is stored as the order's
            ''' package and gets its ID. The lines the package holds are marked as in it
            ''' (OrderItem.PackageID). False when the package is not stored.
            ''' </summary>
            Public Shared Function Update(ByRef p As Shipping.Package) As Boolean
                If p Is Nothing Then Return False
                If p.ID < 0 Then
                    Insert(p, p.OrderID)
                    Return p.ID > 0
                End If
                If p.ID = 0 Then Return False
                Dim a As Contacts.Address = p.DestinationAddress
                If Db.Execute("UPDATE bvc_OrderPackage SET FirstName = @p0, MiddleInitial = @p1, LastName = @p2, CompanyName = @p3, StreetLine1 = @p4, StreetLine2 = @p5, City = @p6, StateName = @p7, StateCode = @p8, " & _
                    "PostalCode = @p9, CountryName = @p10, CountryCode = @p11, PhoneNumber = @p12, FaxNumber = @p13, WebSiteURL = @p14, ShippingMethodName = @p15, ShippingServiceCode = @p16, ShippingCost = @p17, " & _
                    "ShippingType = @p18, TrackingNumber = @p19, ShipDate = @p20, Weight = @p21, Length = @p22, Width = @p23, Height = @p24 WHERE ID = @p25", _
                    a.FirstName & "", a.MiddleInitial & "", a.LastName & "", a.CompanyName & "", a.StreetLine1 & "", a.StreetLine2 & "", a.City & "", a.StateName & "", a.StateCode, _
                    a.PostalCode & "", a.CountryName & "", a.CountryCode & "", a.PhoneNumber & "", a.FaxNumber & "", a.WebSiteURL & "", p.ShippingMethodName & "", p.ShippingServiceCode & "", p.ShippingCost, _
                    CInt(p.ShippingType), p.TrackingNumber & "", ShipDateValue(p), p.Weight, p.Length, p.Width, p.Height, p.ID) = 0 Then Return False
                MarkLines(p)
                Return True
            End Function

            ''' <summary>
            ''' Deletes the stored package with this ID; its lines go back to its order's first
            ''' package. False when there is no such package.
            ''' </summary>
            Public Shared Function Delete(ByVal packageID As Integer) As Boolean
                Dim orderID As Object = Db.Scalar("SELECT OrderID FROM bvc_OrderPackage WHERE ID = @p0", packageID)
                If orderID Is Nothing Then Return False
                Dim p As New Shipping.Package
                p.ID = packageID
                Return RemovePackageFromOrder(CInt(orderID), p)
            End Function

            ''' <summary>
            ''' Sets the package's dimensions from the lines it holds: Weight their quantities
            ''' times weights, Length the longest line's, Width the widest line's, Height their
            ''' quantities times heights stacked.
            ''' </summary>
            Public Shared Sub TotalPackageDimensions(ByRef p As Shipping.Package)
                If p Is Nothing Then Return
                Dim weight As Decimal = 0
                Dim length As Decimal = 0
                Dim width As Decimal = 0
                Dim height As Decimal = 0
                For Each item As Orders.OrderItem In GetItemsForPackage(p.ID)
                    weight += item.Qty * item.Weight
                    length = Math.Max(length, item.Length)
                    width = Math.Max(width, item.Width)
                    height += item.Qty * item.Height
                Next
                p.Weight = weight
                p.Length = length
                p.Width = width
                p.Height = height
            End Sub

            ''' <summary>
            ''' Shipped when the package holds lines and every one has shipped in full
            ''' (OrderItem.QtyShipped); ToShip otherwise.
            ''' </summary>
            Public Shared Function GetPackageShippingStatus(ByRef p As Shipping.Package) As Shipping.PackageShippingStatus
                If p Is Nothing Then Return Shipping.PackageShippingStatus.ToShip
                Dim items As ArrayList = GetItemsForPackage(p.ID)
                If items.Count = 0 Then Return Shipping.PackageShippingStatus.ToShip
                For Each item As Orders.OrderItem In items
                    If item.QtyShipped < item.Qty Then Return Shipping.PackageShippingStatus.ToShip
                Next
                Return Shipping.PackageShippingStatus.Shipped
            End Function

            ''' <summary>
            ''' The order's stored packages, in the order they were added; empty when it has none.
            ''' </summary>
            Friend Shared Function GetPackagesForOrder(ByVal orderID As Integer) As Shipping.Package()
                Dim list As New System.Collections.Generic.List(Of Shipping.Package)
                For Each r As DataRow In Db.GetTable("SELECT * FROM bvc_OrderPackage WHERE OrderID = @p0 ORDER BY ID", orderID).Rows
                    list.Add(FromRow(r))
                Next
                Return list.ToArray()
            End Function

            ''' <summary>
            ''' The lines of the order (not NonShipping) in its package with this ID, oldest first:
            ''' those whose PackageID is the package's, and for the order's first package also
            ''' those whose PackageID names none of its packages. Empty when no package of the
            ''' order has the ID.
            ''' </summary>
            Friend Shared Function ItemsInPackage(ByVal o As Orders.Order, ByVal packageID As Integer) As ArrayList
                Dim list As New ArrayList
                Dim packages() As Shipping.Package = o.Packages
                If Not HasPackage(packages, packageID) Then Return list
                For Each item As Orders.OrderItem In o.Items
                    If Not item.NonShipping Then
                        Dim inPackage As Integer = item.PackageID
                        If Not HasPackage(packages, inPackage) Then inPackage = packages(0).ID
                        If inPackage = packageID Then list.Add(item)
                    End If
                Next
                Return list
            End Function

            Private Shared Function HasPackage(ByVal packages() As Shipping.Package, ByVal packageID As Integer) As Boolean
                For Each p As Shipping.Package In packages
                    If p.ID = packageID Then Return True
                Next
                Return False
            End Function

            ''' <summary>
            ''' Stores the package as a new package of the order (the package made from an order
            ''' keeps the order's values, see Package.Detach), gives it its ID and marks the lines
            ''' it holds as in it.
            ''' </summary>
            Private Shared Sub Insert(ByVal p As Shipping.Package, ByVal orderID As Integer)
                p.Detach()
                p.OrderID = orderID
                Dim a As Contacts.Address = p.DestinationAddress
                p.ID = Db.Insert("INSERT INTO bvc_OrderPackage (OrderID, FirstName, MiddleInitial, LastName, CompanyName, StreetLine1, StreetLine2, City, StateName, StateCode, PostalCode, CountryName, CountryCode, PhoneNumber, FaxNumber, WebSiteURL, " & _
                    "ShippingMethodName, ShippingServiceCode, ShippingCost, ShippingType, TrackingNumber, ShipDate, Weight, Length, Width, Height) " & _
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17, @p18, @p19, @p20, @p21, @p22, @p23, @p24, @p25)", _
                    orderID, a.FirstName & "", a.MiddleInitial & "", a.LastName & "", a.CompanyName & "", a.StreetLine1 & "", a.StreetLine2 & "", a.City & "", a.StateName & "", a.StateCode, a.PostalCode & "", a.CountryName & "", a.CountryCode & "", a.PhoneNumber & "", a.FaxNumber & "", a.WebSiteURL & "", _
                    p.ShippingMethodName & "", p.ShippingServiceCode & "", p.ShippingCost, CInt(p.ShippingType), p.TrackingNumber & "", ShipDateValue(p), p.Weight, p.Length, p.Width, p.Height)
                MarkLines(p)
            End Sub

            ''' <summary>
            ''' Sets PackageID to the package's ID on the lines it holds that do not name it yet.
            ''' </summary>
            Private Shared Sub MarkLines(ByVal p As Shipping.Package)
                Dim o As Orders.Order = OrderServices.GetExistingOrder(p.OrderID)
                If o Is Nothing Then Return
                For Each item As Orders.OrderItem In ItemsInPackage(o, p.ID)
                    If item.PackageID <> p.ID Then Db.Execute("UPDATE bvc_LineItem SET PackageID = @p0 WHERE ID = @p1", p.ID, item.ID)
                Next
            End Sub

            ''' <summary>The ship date to store: Nothing (NULL) before the package has shipped.</summary>
            Private Shared Function ShipDateValue(ByVal p As Shipping.Package) As Object
                If p.ShipDate = Date.MinValue Then Return Nothing
                Return p.ShipDate
            End Function

            ''' <summary>A stored package from its bvc_OrderPackage row.</summary>
            Private Shared Function FromRow(ByVal r As DataRow) As Shipping.Package
                Dim p As New Shipping.Package
                p.ID = CInt(r("ID"))
                p.OrderID = CInt(r("OrderID"))
                With p.DestinationAddress
                    .FirstName = r("FirstName") & ""
                    .MiddleInitial = r("MiddleInitial") & ""
                    .LastName = r("LastName") & ""
                    .CompanyName = r("CompanyName") & ""
                    .StreetLine1 = r("StreetLine1") & ""
                    .StreetLine2 = r("StreetLine2") & ""
                    .City = r("City") & ""
                    .StateName = r("StateName") & ""
                    .StateCode = CInt(r("StateCode"))
                    .PostalCode = r("PostalCode") & ""
                    .CountryName = r("CountryName") & ""
                    .CountryCode = r("CountryCode") & ""
                    .PhoneNumber = r("PhoneNumber") & ""
                    .FaxNumber = r("FaxNumber") & ""
                    .WebSiteURL = r("WebSiteURL") & ""
                End With
                p.ShippingMethodName = r("ShippingMethodName") & ""
                p.ShippingServiceCode = r("ShippingServiceCode") & ""
                p.ShippingCost = CDec(r("ShippingCost"))
                p.ShippingType = CType(CInt(r("ShippingType")), Shipping.ShippingMethodType2)
                p.TrackingNumber = r("TrackingNumber") & ""
                If Not IsDBNull(r("ShipDate")) Then p.ShipDate = CDate(r("ShipDate"))
                p.Weight = CDec(r("Weight"))
                p.Length = CDec(r("Length"))
                p.Width = CDec(r("Width"))
                p.Height = CDec(r("Height"))
                Return p
            End Function

        End Class

    End Class

End Namespace
