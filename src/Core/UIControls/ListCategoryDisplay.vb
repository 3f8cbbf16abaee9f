Imports TorriTra.IXNOTRO.Core.CatalogServices

Namespace TorriTra.IXNOTRO.Core.UIControls

    ''' <summary>
    ''' One category as a row of a list: its image and its name, both linked to the category. Rows
    ''' made for an AlternatingItem take the class ListCategoryDisplayAlternate, the others
    ''' ListCategoryDisplay. Renders nothing when the category cannot be found.
    ''' </summary>
    Public Class ListCategoryDisplay
        Inherits Control

        Private _ItemType As ListItemType = ListItemType.Item
        Private _Category As Catalog.Category

        ''' <summary>
        ''' A row of the given kind: Item for even rows, AlternatingItem for odd ones.
        ''' </summary>
        Public Sub New(ByVal itemType As ListItemType)
            _ItemType = itemType
        End Sub

        ''' <summary>
        ''' The category shown (0 when none is loaded); setting it loads the category.
        ''' </summary>
        Public Property CategoryID() As Integer
            Get
                If _Category Is Nothing Then Return 0
                Return _Category.ID
            End Get
            Set(ByVal value As Integer)
                _Category = Categories.GetCategory(value)
            End Set
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            If _Category Is Nothing Then Return
            Dim css As String = If(_ItemType = ListItemType.AlternatingItem, "ListCategoryDisplayAlternate", "ListCategoryDisplay")
            Dim a As String = "<a " & Categories.LinkAttributes(_Category.ID, _Category.CustomPageOn, _Category.CustomPageURL, _Category.CustomPageOpenInNewWindow) & ">"
            writer.Write("<table class=""" & css & """ width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""3""><tr>")
            writer.Write("<td valign=""top"">" & a & ControlHelper.ImageTag(_Category.ImageURL, _Category.Name, True) & "</a></td>")
            writer.Write("<td valign=""top"" width=""100%"">" & a & HttpUtility.HtmlEncode(_Category.Name) & "</a></td>")
            writer.Write("</tr></table>")
        End Sub

    End Class

End Namespace
