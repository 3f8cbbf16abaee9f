Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' One product as its image and its name, both linked to its product page, and its price.
    ''' Renders nothing when the product cannot be found.
    ''' </summary>
    Public Class SingleProductDisplay
        Inherits Control

        Private _ProductID As String = ""
        Private _Product As Catalog.Product

        ''' <summary>Show the image at the store's tiny size instead of its small size.</summary>
        Public Property UseTinyImages As Boolean

        ''' <summary>
        ''' The product shown; setting it loads the product.
        ''' </summary>
        Public Property ProductID() As String
            Get
                Return _ProductID
            End Get
            Set(ByVal value As String)
                _ProductID = value & ""
                _Product = Products.GetProduct(_ProductID)
                Pipelines.ProductPricingPipeline.Run(_Product)
            End Set
        End Property

        Public Sub LoadProduct(ByVal productID As String)
            Me.ProductID = productID
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If _Product Is Nothing Then Return
            Dim a As String = "<a href=""" & WebAppSettings.SiteStandardRoot & "productinfo.aspx?productID=" & HttpUtility.UrlEncode(_Product.ID) & """>"
            writer.Write("<div class=""SingleProductDisplay"">" & a & ControlHelper.ImageTag(_Product.ImageFileSmall, _Product.ProductName, UseTinyImages) & "</a><br>")
            writer.Write(a & HttpUtility.HtmlEncode(_Product.ProductName) & "</a><br>")
            writer.Write("<span class=""SitePrice"">" & String.Format("{0:c}", _Product.SitePrice) & "</span></div>")
        End Sub

    End Class

End Namespace
