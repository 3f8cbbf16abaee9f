Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' One product in detail: its image beside its name (both linked to its product page), its
    ''' price and its short description. Renders nothing when the product cannot be found.
    ''' </summary>
    Public Class DetailProductDisplay
        Inherits Control

        Private _ProductID As String = ""
        Private _Product As Catalog.Product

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

        ''' <summary>
        ''' Loads the product shown, as setting ProductID does.
        ''' </summary>
        Public Sub LoadProduct(ByVal productID As String)
            Me.ProductID = productID
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If _Product Is Nothing Then Return
            Dim a As String = "<a href=""" & WebAppSettings.SiteStandardRoot & "productinfo.aspx?productID=" & HttpUtility.UrlEncode(_Product.ID) & """>"
            writer.Write("<table class=""DetailProductDisplay"" border=""0"" cellspacing=""0"" cellpadding=""3""><tr>")
            writer.Write("<td valign=""top"">" & a & ControlHelper.ImageTag(_Product.ImageFileSmall, _Product.ProductName, False) & "</a></td>")
            writer.Write("<td valign=""top"">" & a & HttpUtility.HtmlEncode(_Product.ProductName) & "</a><br>")
            writer.Write("<span class=""SitePrice"">" & String.Format("{0:c}", _Product.SitePrice) & "</span><br>")
            writer.Write("<div class=""ShortDescription"">" & _Product.ShortDescription & "</div></td>")
            writer.Write("</tr></table>")
        End Sub

    End Class

End Namespace
