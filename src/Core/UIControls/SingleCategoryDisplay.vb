Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' One category as its image and its name, both linked to the category. Renders nothing when
    ''' the category cannot be found.
    ''' </summary>
    Public Class SingleCategoryDisplay
        Inherits Control

        Private _Category As Catalog.Category

        ''' <summary>Show the image at the store's tiny size instead of its small size.</summary>
        Public Property UseTinyImages As Boolean

        ''' <summary>
        ''' The category shown (0 when none is loaded); setting it loads the category, as
        ''' LoadCategory does.
        ''' </summary>
        Public Property CategoryID() As Integer
            Get
                If _Category Is Nothing Then Return 0
                Return _Category.ID
            End Get
            Set(ByVal value As Integer)
                LoadCategory(value)
            End Set
        End Property

        Public Sub LoadCategory(ByVal categoryID As Integer)
            _Category = Categories.GetCategory(categoryID)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If _Category Is Nothing Then Return
            Dim a As String = "<a " & Categories.LinkAttributes(_Category.ID, _Category.CustomPageOn, _Category.CustomPageURL, _Category.CustomPageOpenInNewWindow) & ">"
            writer.Write("<div class=""SingleCategoryDisplay"">" & a & ControlHelper.ImageTag(_Category.ImageURL, _Category.Name, UseTinyImages) & "</a><br>")
            writer.Write(a & HttpUtility.HtmlEncode(_Category.Name) & "</a></div>")
        End Sub

    End Class

End Namespace
