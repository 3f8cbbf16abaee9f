Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The categories a product is in: every category, ticked where the product is linked to it.
''' </summary>
Public Class products_products_edit_categories
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents chkCategories As System.Web.UI.WebControls.CheckBoxList
    Protected WithEvents btnSaveChanges As System.Web.UI.WebControls.ImageButton
    Protected WithEvents producttabs As AdminProductTabs

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permissions are checked on every request, postbacks included, because these calls
        ' come before the IsPostBack test.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageCatalog)
        SOLNOROStore.CheckThisPage(Security.RolePermission.CategorizeProducts)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The id is kept in ViewState so that saves and tab clicks on later postbacks act on
            ' the same product. The & "" turns a missing parameter into an empty string instead of
            ' Nothing.
            ViewState("ID") = Request.Params("id") & ""
            Dim p As Catalog.Product = CatalogServices.Products.GetProduct(CStr(ViewState("ID")))
            If p Is Nothing Then
                msg.ShowError("Couldn't load product with ID " & HttpUtility.HtmlEncode(CStr(ViewState("ID"))))
            Else
                lblProductName.Text = HttpUtility.HtmlEncode(p.ID & " " & p.ProductName)
            End If
            ' The tree is loaded even when the product was not found, and the error message is
            ' shown above it.
            LoadCategories()
        End If
    End Sub

    Private Sub LoadCategories()
        ' The product's linked categories are read once, and each tree row is then matched against
        ' them.
        Dim linked As DataTable = CatalogServices.Products.GetCategories(CStr(ViewState("ID")))
        chkCategories.Items.Clear()
        For Each r As DataRow In CatalogServices.Categories.GetFullCategoryTree().Rows
            ' Three dots per tree level, as on the other category lists.
            Dim item As New ListItem(New String("."c, 3 * CInt(r("Depth"))) & CStr(r("Name")), CStr(r("ID")))
            ' The match uses a DataTable.Select filter such as "ID = 7" on the ID column, and CInt
            ' throws on an ID that is not numeric.
            item.Selected = linked.Select("ID = " & CInt(r("ID"))).Length > 0
            chkCategories.Items.Add(item)
        Next
    End Sub

    Private Function SaveCategories() As Boolean
        ' An unknown product ID saves nothing and returns False, so the save button leaves the
        ' user on this page.
        If CatalogServices.Products.GetProduct(CStr(ViewState("ID"))) Is Nothing Then Return False
        Dim linked As DataTable = CatalogServices.Products.GetCategories(CStr(ViewState("ID")))
        For Each item As ListItem In chkCategories.Items
            ' Only differences are written. For example, with categories 3 and 5 linked and 5 and
            ' 8 ticked, category 8 is added, category 3 is removed and category 5 is left
            ' untouched.
            Dim wasLinked As Boolean = linked.Select("ID = " & CInt(item.Value)).Length > 0
            If item.Selected AndAlso Not wasLinked Then
                CatalogServices.Products.AddCategoryToProduct(CStr(ViewState("ID")), item.Value)
            ElseIf wasLinked AndAlso Not item.Selected Then
                CatalogServices.Products.RemoveCategoryFromProduct(CStr(ViewState("ID")), item.Value)
            End If
        Next
        Return True
    End Function

    Private Sub btnSaveChanges_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveChanges.Click
        If SaveCategories() Then
            ' The redirect happens only after a successful save. The id is URL-encoded so that any
            ' character in it stays inside the one parameter.
            Response.Redirect("products_products_edit.aspx?id=" & Server.UrlEncode(CStr(ViewState("ID"))))
        End If
    End Sub

    ''' <summary>
    ''' As on the other product pages, the ticks are saved before another tab opens.
    ''' </summary>
    Private Sub producttabs_ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles producttabs.ButtonClicked
        ' The save result is ignored, so a failed save does not stop the tab from opening.
        SaveCategories()
    End Sub

End Class
