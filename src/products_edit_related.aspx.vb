Imports System.Web
Imports TorriTra.IXNOTRO.Core

Partial Class products_products_edit_related

    Inherits BaseAdminPage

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

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load


        ' Both permissions are checked on every request, postbacks included.
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminAccess)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ManageProducts)

        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' Expires the response now and turns off caching, so the related-items list isn't
            ' served from a cache.
            Response.Cache.SetExpires(DateTime.UtcNow.ToLocalTime)
            Response.Cache.SetCacheability(HttpCacheability.NoCache)
            Response.Cache.SetValidUntilExpires(True)
            If Not Request.Params("id") Is Nothing Then
                ' The ID is kept in ViewState so the add and remove handlers work on the same
                ' product on postback.
                ViewState("ID") = Request.Params("id")
                LoadItems()
            Else
                ' Without an id, only an error is shown and no list is loaded.
                msg.ShowError("Coulnd't load product! No ID.")
            End If

        End If
    End Sub


    Private Sub LoadItems()

        Dim product As New Catalog.Product
        ' Looks the product up by the string ID kept in ViewState. A missing product shows an
        ' error naming that ID.
        product = CatalogServices.Products.GetProduct(CStr(ViewState("ID")))

        If Not product Is Nothing Then
            Me.lblProductName.Text = product.ID & " " & product.ProductName
            ' The list is rebuilt from GetRelatedItems each time. It shows ProductName, and its
            ' value is the related product's id, which the remove handler passes back.
            Me.inCategories.Items.Clear()
            Me.inCategories.DataSource = CatalogServices.Products.GetRelatedItems(product.ID, True)
            Me.inCategories.DataTextField = "ProductName"
            Me.inCategories.DataValueField = "id"
            Me.inCategories.DataBind()

        Else
            msg.ShowError("Couldn't load product with ID " & ViewState("ID"))
        End If
        product = Nothing

    End Sub

    Private Sub btnDelCategories_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelCategories.Click
        Dim I As Integer
        ' Walks every list item by index and removes each selected one from the product. The list
        ' itself isn't changed during the loop, so indexes stay stable, and LoadItems rebuilds it
        ' afterwards.
        For I = 0 To Me.inCategories.Items.Count - 1
            If Me.inCategories.Items(I).Selected Then
                CatalogServices.Products.RemoveRelatedItemFromProduct(CStr(ViewState("ID")), Me.inCategories.Items(I).Value)
            End If
        Next
        Me.LoadItems()
    End Sub

    Private Sub btnAddCategories_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddCategories.Click
        Dim Index As Integer
        ' Adds each product picked in ProductPicker1 as a related item, then reloads the list so
        ' the additions appear.
        For Index = 0 To Me.ProductPicker1.SelectedProducts.Count - 1
            CatalogServices.Products.AddRelatedItemToProduct(CStr(ViewState("ID")), CStr(Me.ProductPicker1.SelectedProducts.Item(Index)))

        Next
        LoadItems()

    End Sub

End Class
