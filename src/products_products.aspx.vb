' Lets an administrator manage catalog products: after permission checks it fills a product-type
' list, then creates, edits, deletes or clones products chosen in the ProductPicker control. New
' and clone IDs are trimmed and upper-cased before a lookup rejects IDs already in use. A
' successful create or clone redirects to the edit page. Edit and clone act on only the first
' selected product, while delete acts on every selected one and then reloads the picker's last
' search.
Option Strict On
Option Explicit On 

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog

Public Class products_products
    Inherits BaseAdminPage


#Region " Web Form Designer Generated Code "

    Protected WithEvents btnAddProduct As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lstProductTypes As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelete As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents NewIDField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnClone As System.Web.UI.WebControls.ImageButton
    Protected WithEvents CloneIDField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents btnAmazon As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ProductPicker1 As ProductPicker

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any control is
        ' filled.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ViewProductsCategory)
        SOLNOROStore.CheckThisPage(Security.RolePermission.BrowseFindProductsCategory)

        ' The meta tags and the type list are bound only on the first load, so on a postback the
        ' list keeps the user's selection.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            LoadProductTypes()
        End If

    End Sub

    Private Sub LoadProductTypes()
        lstProductTypes.DataSource = CatalogServices.ProductTypes.ListProductTypes()
        lstProductTypes.DataTextField = "ProductTypeName"
        lstProductTypes.DataValueField = "ID"
        lstProductTypes.DataBind()

        'select the generic product type by default
        For x As Integer = 0 To lstProductTypes.Items.Count - 1
            ' Items are matched by exact display text. If nothing matches, the first bound item
            ' stays selected. If several match, the last one wins, because each match clears the
            ' earlier selection.
            If lstProductTypes.Items(x).Text = "Generic Product" Then
                lstProductTypes.ClearSelection()
                lstProductTypes.Items(x).Selected = True
            End If
        Next
    End Sub

    Private Sub btnAddProduct_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddProduct.Click
        msg.Clear()
        ' The normalized ID is written back to the text box so the lookup, the comparison and the
        ' creation all use one value; for example, " ab12 " becomes "AB12".
        NewIDField.Text = NewIDField.Text.Trim.ToUpper
        If NewIDField.Text.Trim.Length < 1 Then
            msg.ShowWarning("Please enter a unique ID for the new product.")
            Exit Sub
        End If

        'check to see if it already exists
        Dim m As Catalog.Product = CatalogServices.Products.GetProduct(NewIDField.Text, True)
        ' A clash is found by comparing the returned product's trimmed, upper-cased ID with the
        ' entered ID, so a product stored as "ab12 " still blocks "AB12".
        If m.ID.Trim.ToUpper = NewIDField.Text Then
            msg.ShowWarning("A product with that ID already exists. Please choose another ID.")
            Exit Sub
        End If

        ' SelectedValue is the product type ID bound in LoadProductTypes, converted to Integer. A
        ' Nothing result shows an error instead of redirecting.
        m = CatalogServices.Products.CreateNewProduct(CInt(lstProductTypes.SelectedValue), NewIDField.Text)
        If m Is Nothing Then
            msg.ShowError("Error While Adding New Product!")
        Else
            Response.Redirect("products_products_edit.aspx?id=" & m.ID)
        End If

    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click
        msg.Clear()

        Dim strproduct As String = ""
        ' Only the first selected product is taken. With no selection, strproduct stays empty and
        ' the check below stops the edit.
        For intIndex As Integer = 0 To ProductPicker1.SelectedProducts.Count - 1
            strproduct = CStr(ProductPicker1.SelectedProducts.Item(intIndex))
            Exit For
        Next

        If strproduct = "" Then
            msg.ShowWarning("Please select a product from the list before clicking the edit button.")
            Exit Sub
        End If

        Response.Redirect("products_products_edit.aspx?id=" & strproduct)

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        ' Every selected product ID is deleted in turn. The picker then reruns its last search so
        ' its list is rebuilt after the deletes.
        For x As Integer = 0 To ProductPicker1.SelectedProducts.Count - 1
            CatalogServices.Products.Delete(CStr(ProductPicker1.SelectedProducts.Item(x)))
        Next
        ProductPicker1.LoadLastSearch()
    End Sub

    Private Sub btnClone_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClone.Click
        Dim strproduct As String = ""
        msg.Clear()
        CloneIDField.Text = CloneIDField.Text.Trim.ToUpper
        If CloneIDField.Text.Trim.Length < 1 Then
            msg.ShowWarning("Please enter a new ID for the clone product")
            Exit Sub
        End If

        ' As in the edit handler, only the first selected product is used as the clone source.
        For i As Integer = 0 To ProductPicker1.SelectedProducts.Count - 1
            strproduct = CStr(ProductPicker1.SelectedProducts.Item(i))
            Exit For
        Next

        If strproduct = "" Then
            msg.ShowWarning("Please select an item to clone from the list first.")
            Exit Sub
        End If

        'Chk if product ID already exists
        Dim m As Catalog.Product
        m = CatalogServices.Products.GetProduct(CloneIDField.Text, True)
        ' This uses the same trimmed, upper-cased comparison as the add handler, so the clone
        ' can't take an existing ID.
        If m.ID.Trim.ToUpper = CloneIDField.Text Then
            msg.ShowWarning("A product with that ID already exists. Please choose another ID.")
            Exit Sub
        End If

        ' The clone ID was already trimmed and upper-cased above, so repeating Trim.ToUpper here
        ' leaves it unchanged.
        m = CatalogServices.Products.Clone(strproduct, CloneIDField.Text.Trim.ToUpper)
        If m Is Nothing Then
            msg.ShowError("Error While Cloning Product!")
        Else
            Response.Redirect("products_products_edit.aspx?id=" & m.ID)
        End If

    End Sub

    Private Sub btnAmazon_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAmazon.Click
        Response.Redirect("products_amazon.aspx")
    End Sub

End Class
