Namespace TorriTra.IXNOTRO.Core.Orders

    ''' <summary>
    ''' The order's stored packages (bvc_OrderPackage, see ShippingServices.Packages).
    ''' </summary>
    Partial Public Class Order

        ''' <summary>
        ''' Puts the order's stored packages in Packages. False, leaving Packages as it is, when
        ''' the order has none stored: it then ships in the one package GeneratePackages makes.
        ''' </summary>
        Private Function LoadStoredPackages() As Boolean
            If ID <= 0 Then Return False
            Dim stored() As Shipping.Package = ShippingServices.Packages.GetPackagesForOrder(ID)
            If stored.Length = 0 Then Return False
            _Packages = stored
            Return True
        End Function

        ''' <summary>
        ''' Stores the packages in Packages as they are (ShippingServices.Packages.Update), when
        ''' the order is saved. The package made from this order is not stored: what it holds is
        ''' the order's own. A package made from another copy of the order (put in Packages by a
        ''' caller that changed it) is stored as the order's package.
        ''' </summary>
        Friend Sub SavePackages()
            For Each p As Shipping.Package In _Packages
                If p.ID > 0 OrElse (p.ID < 0 AndAlso Not p.IsMadeFrom(Me)) Then ShippingServices.Packages.Update(p)
            Next
        End Sub

    End Class

End Namespace
