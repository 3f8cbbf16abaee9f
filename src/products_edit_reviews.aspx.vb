Imports TorriTra.IXNOTRO.Core

''' <summary>
''' A product's reviews, approved or not; each opens in products_reviews_Edit.aspx, which comes
''' back here.
''' </summary>
Public Class products_products_edit_reviews
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgReviews As System.Web.UI.WebControls.DataGrid
    Protected WithEvents producttabs As AdminProductTabs

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permissions are checked on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.EditSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageProductReviews)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The id is kept in ViewState so that postbacks and the ReturnURL below use the same
            ' product.
            ViewState("ID") = Request.Params("id") & ""
            Dim p As Catalog.Product = CatalogServices.Products.GetProduct(CStr(ViewState("ID")))
            If p Is Nothing Then
                msg.ShowError("Couldn't load product with ID " & HttpUtility.HtmlEncode(CStr(ViewState("ID"))))
            Else
                lblProductName.Text = HttpUtility.HtmlEncode(p.ID & " " & p.ProductName)
            End If
            LoadReviews()
        End If
    End Sub

    Private Sub LoadReviews()
        dgReviews.DataSource = CatalogServices.ProductReviews.GetForProduct(CStr(ViewState("ID")), True)
        dgReviews.DataBind()
    End Sub

    Private Sub dgReviews_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgReviews.EditCommand
        ' The whole return address is URL-encoded so that its own query stays inside one
        ' parameter. For example, id 42 gives
        ' ReturnURL=products_products_edit_reviews.aspx%3fid%3d42.
        Response.Redirect("products_reviews_Edit.aspx?ReviewID=" & CInt(dgReviews.DataKeys(e.Item.ItemIndex)) & "&ReturnURL=" & Server.UrlEncode("products_products_edit_reviews.aspx?id=" & CStr(ViewState("ID"))))
    End Sub

    Private Sub dgReviews_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgReviews.DeleteCommand
        ' The grid is rebound after the delete, so DataKeys again matches the visible rows.
        CatalogServices.ProductReviews.Delete(CInt(dgReviews.DataKeys(e.Item.ItemIndex)))
        LoadReviews()
    End Sub

End Class
