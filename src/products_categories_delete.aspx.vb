''' <summary>
''' Confirms and performs the deletion of one catalog category, named by the id request value, then
''' returns to the category listing. Page_Load runs on every request, postbacks included, and
''' chooses one of three outcomes. A category with child categories gets a warning and no delete
''' button. One with assigned items gets a question and keeps the button. An empty one is deleted at
''' once without confirmation. The category id and the retID value go into ViewState so the Delete
''' click handler, which runs after Page_Load, can delete and redirect back.
''' </summary>
Public Class products_categories_delete
    Inherits BaseAdminPage
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblCategoryName As System.Web.UI.WebControls.Label
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelete As System.Web.UI.WebControls.ImageButton

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any category
        ' lookup.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AllowAdmin)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AllowCategoriesAndRelationships)

        If Not Page.IsPostBack Then
            'Load static Meta tag content from configuration file
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

        ' Visible persists across postbacks, so it is reset here, and only the child-category
        ' branch hides it again.
        btnDelete.Visible = True

        msg.Clear()
        msg.MessageMode = TorriTra.WebControls.WebPageMessageMode.Warning
        ' Saved each load so that either redirect after a delete can hand this value to the
        ' listing page as CategoryID.
        ViewState("returnID") = Request.Params("retID")

        Dim categoryId As String = Request.Params("id")
        ' In Visual Basic, comparing a String to Nothing with = treats both a missing parameter
        ' and an empty string as not supplied.
        If categoryId = Nothing Then
            'CategoryID was not supplied
            Response.Redirect("products_categories.aspx", True)
        Else
            ViewState("CategoryID") = categoryId
            Dim c As TorriTra.IXNOTRO.Core.Catalog.Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(CType(categoryId, Integer))
            If c Is Nothing Then
                Response.Redirect("products_categories.aspx")
            Else
                Dim ds As DataTable = TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(c.ID)
                ' Children are checked before items, so a category with both shows only the
                ' sub-category warning.
                If ds.Rows.Count > 0 Then
                    lblCategoryName.Text = "Delete " & c.Name & "?"
                    msg.ShowWarning("Please delete sub categories first.")
                    btnDelete.Visible = False
                ElseIf (TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetItemCount(c) > 0) Then
                    lblCategoryName.Text = "Delete "
                    lblCategoryName.Text &= c.Name
                    lblCategoryName.Text &= " ?"
                    ' The count is fetched again for the text; with 3 items the message reads
                    ' "This category has 3 items assigned to it."
                    msg.ShowQuestion(String.Concat(" This category has <font class=FormLabel>", TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetItemCount(c).ToString, " items</font> assigned to it."))
                Else
                    ' Reached only when there are no children and no items, so the category is
                    ' removed on first view without any confirmation.
                    TorriTra.IXNOTRO.Core.CatalogServices.Categories.DeleteCategory(CType(categoryId, Integer))
                    Response.Redirect("products_categories.aspx?CategoryID=" & ViewState("returnID"))
                End If
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("products_categories.aspx")
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        ' On this postback Page_Load has already rerun the checks; the button is visible only when
        ' there are no child categories.
        TorriTra.IXNOTRO.Core.CatalogServices.Categories.DeleteCategory(ViewState("CategoryID"))
        Response.Redirect("products_categories.aspx?CategoryID=" & ViewState("returnID"))
    End Sub
End Class
