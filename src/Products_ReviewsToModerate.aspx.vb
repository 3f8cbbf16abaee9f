Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The reviews not yet approved (the dashboard's to-do leads here), each to approve, edit or
''' delete.
''' </summary>
Public Class Products_ReviewsToModerate
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgReviews As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.EditSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageProductReviews)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The grid is bound only on the first request. Each command handler below rebinds it
            ' after changing a review.
            LoadReviews()
        End If
    End Sub

    Private Sub LoadReviews()
        ' Only reviews not yet approved are listed, so an approved review drops out of the grid on
        ' the next rebind.
        dgReviews.DataSource = CatalogServices.ProductReviews.GetNotApprovedReviews()
        dgReviews.DataBind()
    End Sub

    Private Sub dgReviews_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgReviews.UpdateCommand
        ' The grid's Update command is used for approval, and DataKeys at the clicked row's index
        ' gives the review ID.
        CatalogServices.ProductReviews.ApproveReview(CInt(dgReviews.DataKeys(e.Item.ItemIndex)))
        LoadReviews()
    End Sub

    ''' <summary>
    ''' The editor comes back to this page when no ReturnURL is given.
    ''' </summary>
    Private Sub dgReviews_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgReviews.EditCommand
        ' Only the review ID goes in the query string, and no ReturnURL is added.
        Response.Redirect("products_reviews_Edit.aspx?ReviewID=" & CInt(dgReviews.DataKeys(e.Item.ItemIndex)))
    End Sub

    Private Sub dgReviews_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgReviews.DeleteCommand
        ' The review is deleted at once and the grid is rebound, so its row is gone from the
        ' returned page.
        CatalogServices.ProductReviews.Delete(CInt(dgReviews.DataKeys(e.Item.ItemIndex)))
        LoadReviews()
    End Sub

End Class
