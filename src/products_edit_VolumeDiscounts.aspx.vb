Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports System.Web.UI.WebControls

''' <summary>
''' Lists and edits quantity-based price levels for one product in a DataGrid. The product id
''' arrives in the query string on the first request and is kept in view state under "EditID" for
''' every later postback. Every add, edit, cancel, update and delete handler changes the stored
''' levels or the grid's edit row and then calls LoadLevels. That call rebinds the grid from the
''' database, so the display always reflects the stored rows.
''' </summary>
Public Class products_products_edit_VolumeDiscounts
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents dgLevels As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnAddNewLevel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    Protected WithEvents lblOriginalPrice As System.Web.UI.WebControls.Label
    Protected WithEvents QtyField As System.Web.UI.WebControls.TextBox
    Protected WithEvents PriceField As System.Web.UI.WebControls.TextBox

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
        Dim ProductID As String

        'Put user code to initialize the page here
        'Check if this user has permission to view this page here.

        SOLNOROStore.CheckThisPage(RolePermission.LoginToAdmin)
        SOLNOROStore.CheckThisPage(RolePermission.CatalogEdit)


        If Page.IsPostBack = False Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            ProductID = Request.Params("id")

            ' EditID is only stored when the id is non-blank. Otherwise the later service calls
            ' receive Nothing from view state.
            If Not ProductID Is Nothing AndAlso ProductID.Trim.Length >= 1 Then
                'Save ID Of Setting Page as EditPageID
                Me.ViewState("EditID") = ProductID
            End If

            LoadLevels()
            ' The product name and price labels are filled only on the first request.
            SetProductName()
        End If

    End Sub
    Private Sub SetProductName()
        Dim product As New Catalog.Product
        product = CatalogServices.Products.GetProduct(Request.Params("ID"))
        If Not product Is Nothing Then
            Me.lblProductName.Text = product.ID & " " & product.ProductName
            ' The {0:c} format renders the site price as currency under the current culture.
            Me.lblOriginalPrice.Text = String.Format("{0:c}", product.SitePrice)
        End If
        product = Nothing
    End Sub
    Private Sub btnAddNewLevel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddNewLevel.Click
        ' Quantity goes through CInt and price through CDec, so both boxes must hold text that
        ' parses as a number under the current culture.
        CatalogServices.ProductVolumeDiscounts.CreateNew(Me.ViewState("EditID"), CInt(Me.QtyField.Text.Trim), CDec(Me.PriceField.Text.Trim))
        LoadLevels()
    End Sub
    Public Sub LoadLevels()
        'Load Current Level Settings
        Dim ds As DataSet = CatalogServices.ProductVolumeDiscounts.GetForProduct(Me.ViewState("EditID"))
        ' The grid is rebound only when a result with at least one table comes back. Otherwise it
        ' keeps whatever it showed before.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            dgLevels.DataSource = ds.Tables(0)
            dgLevels.DataBind()
        End If
        ds = Nothing
    End Sub

    Private Sub dgLevels_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.EditCommand
        ' Setting the edit row alone does not redraw it. The grid has to be rebound for that row
        ' to switch to its edit template.
        Me.dgLevels.EditItemIndex = e.Item.ItemIndex
        LoadLevels()
    End Sub

    Private Sub dgLevels_Cancel(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.CancelCommand
        Me.dgLevels.EditItemIndex = -1
        LoadLevels()
    End Sub

    Private Sub dgLevels_Update(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.UpdateCommand

        Dim NumField As TextBox
        Dim DiscField As TextBox
        ' The row's key comes from DataKeys at the clicked item's index, which is the level's own
        ' id rather than the product id.
        Dim id As String = Me.dgLevels.DataKeys(e.Item.ItemIndex)
        ' Assign the NumField textbox to the textbox in the e.Item:
        NumField = CType(e.Item.Cells(0).FindControl("TotalBox"), TextBox)
        DiscField = CType(e.Item.Cells(1).FindControl("ChargeBox"), TextBox)

        ' The edited price is converted with CDbl here, while the add handler uses CDec.
        CatalogServices.ProductVolumeDiscounts.Update(id, Me.ViewState("EditID"), CInt(NumField.Text), CDbl(DiscField.Text))

        ' The edit row is reset before rebinding, so the grid leaves edit mode and shows the saved
        ' values.
        Me.dgLevels.EditItemIndex = -1
        LoadLevels()
    End Sub

    Private Sub dgLevels_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgLevels.DeleteCommand
        Dim id As String = Me.dgLevels.DataKeys(e.Item.ItemIndex)
        CatalogServices.ProductVolumeDiscounts.Delete(id)
        LoadLevels()
    End Sub

End Class
