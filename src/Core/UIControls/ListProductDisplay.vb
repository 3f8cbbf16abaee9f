Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' One product as a row of a list: its image, its name (both linked to its product page) and
    ''' its price. Rows made for an AlternatingItem take the class ListProductDisplayAlternate, the
    ''' others ListProductDisplay, so that a list can stripe them. Renders nothing when the product
    ''' cannot be found.
    ''' </summary>
    Public Class ListProductDisplay
        Inherits Control

        Private _ItemType As ListItemType = ListItemType.Item
        Private _ProductID As String = ""
        Private _Product As Catalog.Product

        ''' <summary>
        ''' A row of the given kind: Item for even rows, AlternatingItem for odd ones.
        ''' </summary>
        Public Sub New(ByVal itemType As ListItemType)
            _ItemType = itemType
        End Sub

        ''' <summary>
        ''' The product shown; setting it loads the product, priced for the current shopper.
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

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If _Product Is Nothing Then Return
            Dim css As String = If(_ItemType = ListItemType.AlternatingItem, "ListProductDisplayAlternate", "ListProductDisplay")
            Dim a As String = "<a href=""" & WebAppSettings.SiteStandardRoot & "productinfo.aspx?productID=" & HttpUtility.UrlEncode(_Product.ID) & """>"
            writer.Write("<table class=""" & css & """ width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""3""><tr>")
            writer.Write("<td valign=""top"">" & a & ControlHelper.ImageTag(_Product.ImageFileSmall, _Product.ProductName, True) & "</a></td>")
            writer.Write("<td valign=""top"" width=""100%"">" & a & HttpUtility.HtmlEncode(_Product.ProductName) & "</a></td>")
            writer.Write("<td valign=""top"" align=""right""><span class=""SitePrice"">" & String.Format("{0:c}", _Product.SitePrice) & "</span></td>")
            writer.Write("</tr></table>")
        End Sub

    End Class

End Namespace
