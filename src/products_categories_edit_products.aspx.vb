''' <summary>
''' Admin page for choosing which products belong to one catalog category. On first load it records
''' the category id from the query string in ViewState and lists the category's current products.
''' Add and Remove call the catalog services at once for each picked or selected product, then
''' reload the list. Save and Cancel only return to the category edit page, because the changes are
''' already stored by then.
''' </summary>
Public Class products_categories_edit_products
    Inherits BaseAdminPage

    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents ProductPicker1 As ProductPicker

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before anything is read
        ' or changed; each is called with its own one-element array.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.ManageCatalog})
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CategorizeProducts})

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            ' A missing id converts to 0, and a non-numeric one makes CInt throw; zero and
            ' negative values are stored as 0. The id is kept in ViewState so that the button
            ' handlers on later postbacks still know the category.
            Dim id As Integer = CInt(Request.Params("id"))
            If id > 0 Then
                Me.ViewState("ID") = id
            Else
                Me.ViewState("ID") = 0
            End If
            LoadProducts()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds lstSelected from the service on each call, so after every add or remove the list
    ''' reflects the stored category; the item values are the product ids that btnRemove hands back.
    ''' </summary>
    Private Sub LoadProducts()
        msg.Clear()
        Dim currCat As TorriTra.IXNOTRO.Core.Catalog.Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(CInt(Me.ViewState("ID")))

        If currCat IsNot Nothing Then
            lblCategoryName.Text = currCat.Name
            lstSelected.DataSource = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProductsIgnoreInventory(currCat)
            lstSelected.DataTextField = "ProductName"
            lstSelected.DataValueField = "id"
            lstSelected.DataBind()
        Else
            ' For example, an id of 0 shows "Couldn't load category 0" and leaves the list
            ' unbound.
            msg.ShowError("Couldn't load category " & Me.ViewState("ID"))
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAdd.Click
        Dim i As Integer
        ' Each picked product id is passed as a string; with nothing picked, the loop does not run
        ' and the list is simply reloaded.
        For i = 0 To ProductPicker1.SelectedProducts.Count - 1
            Call TorriTra.IXNOTRO.Core.CatalogServices.Categories.AddProductToCategory(CInt(Me.ViewState("ID")), CStr(ProductPicker1.SelectedProducts.Item(i)))
        Next
        LoadProducts()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRemove.Click
        Dim i As Integer
        ' Removals go against the stored category while the loop walks the current list items; the
        ' list is rebound only after the loop, so the indexes stay valid throughout.
        For i = 0 To lstSelected.Items.Count - 1
            If lstSelected.Items(i).Selected Then
                Call TorriTra.IXNOTRO.Core.CatalogServices.Categories.RemoveProductFromCategory(CInt(Me.ViewState("ID")), lstSelected.Items(i).Value)
            End If
        Next
        LoadProducts()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles CancelButton.Click
        Response.Redirect("products_categories_edit.aspx?id=" & Me.ViewState("ID"))
    End Sub

    ''' <summary>
    ''' Does the same as Cancel: nothing is saved here, because Add and Remove have already written
    ''' their changes.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SaveButton.Click
        Response.Redirect("products_categories_edit.aspx?id=" & Me.ViewState("ID"))
    End Sub

    Protected WithEvents CancelButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents SaveButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblCategoryName As System.Web.UI.WebControls.Label
    Protected WithEvents lstSelected As System.Web.UI.WebControls.ListBox
    Protected WithEvents btnAdd As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnRemove As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

End Class
