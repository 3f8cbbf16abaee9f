Namespace TorriTra.IXNOTRO.Core.Orders

    Partial Public Class OrderItem

        ''' <summary>How many of the line have shipped.</summary>
        Public Property QtyShipped As Integer

        ''' <summary>The package (Shipping.Package.ID) the line shipped in; 0 before it ships.</summary>
        Public Property PackageID As Integer

    End Class

End Namespace
