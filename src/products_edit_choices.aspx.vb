Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog

''' <summary>
''' A product's choices in their order: its own choices (made here and edited on
''' Products_ProductChoices_Edit.aspx, which comes back here) and the shared ones added to it.
''' </summary>
Public Class products_products_edit_choices
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgChoices As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lstChoiceType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstShared As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnAddShared As System.Web.UI.WebControls.ImageButton
    Protected WithEvents producttabs As AdminProductTabs

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permissions are checked on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.Catalog)
        SOLNOROStore.CheckThisPage(Security.RolePermission.Campaign)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' The product id lives in ViewState, and every handler below reads it from there on
            ' postbacks.
            ViewState("ID") = Request.Params("id") & ""
            Dim p As Product = CatalogServices.Products.GetProduct(CStr(ViewState("ID")))
            If p Is Nothing Then
                msg.ShowError("Couldn't load product with ID " & HttpUtility.HtmlEncode(CStr(ViewState("ID"))))
            Else
                lblProductName.Text = HttpUtility.HtmlEncode(p.ID & " " & p.ProductName)
            End If
            ' The shared-choice list is bound only on the first load. PropertyName is shown, and
            ' the ID is what btnAddShared_Click reads back.
            lstShared.DataSource = CatalogServices.ProductChoices.GetAllShared()
            lstShared.DataTextField = "PropertyName"
            lstShared.DataValueField = "ID"
            lstShared.DataBind()
            LoadChoices()
        End If
    End Sub

    Private Sub LoadChoices()
        ' Each handler that changes the choices calls this afterwards, so the grid rows and their
        ' DataKeys follow the stored order.
        dgChoices.DataSource = CatalogServices.ProductChoices.GetChoicesForProduct(CStr(ViewState("ID")))
        dgChoices.DataBind()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        Dim c As New ProductChoice
        c.IsShared = False
        ' The selected value must be the numeric value of a ProductChoiceType, because CInt throws
        ' on any other text.
        c.TypeCode = CType(CInt(lstChoiceType.SelectedValue), ProductChoiceType)
        ' For example, an item whose text is "Drop Down List" gives the property name "New Drop
        ' Down List" and the display name "Drop Down List".
        c.PropertyName = "New " & lstChoiceType.SelectedItem.Text
        c.DisplayName = lstChoiceType.SelectedItem.Text
        ' A TextArea starts 20 columns wide, and every other type starts with 1 column. All types
        ' start with 1 row and wrapping on.
        c.TextColumns = If(c.TypeCode = ProductChoiceType.TextArea, 20, 1)
        c.TextRows = 1
        c.TextWrap = True
        ' On success, the choice editor opens with the new choice's ID, DOC=1 and RTP set to the
        ' URL-encoded product ID. On failure, the user stays on this page and sees an error.
        If CatalogServices.Products.AddProductChoice(CStr(ViewState("ID")), c) Then
            Response.Redirect("Products_ProductChoices_Edit.aspx?id=" & c.ID & "&DOC=1&RTP=" & Server.UrlEncode(CStr(ViewState("ID"))))
        Else
            msg.ShowError("Couldn't Create New Choice!")
        End If
    End Sub

    Private Sub btnAddShared_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddShared.Click
        ' With nothing selected, for example when no shared choices exist, nothing is added, but
        ' the grid is still rebound.
        If lstShared.SelectedValue <> "" Then
            CatalogServices.Products.AddProductChoiceByID(CStr(ViewState("ID")), CInt(lstShared.SelectedValue))
        End If
        LoadChoices()
    End Sub

    Private Sub dgChoices_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.EditCommand
        ' DataKeys is indexed by row position, and the stored key must convert to an Integer.
        Response.Redirect("Products_ProductChoices_Edit.aspx?id=" & CInt(dgChoices.DataKeys(e.Item.ItemIndex)) & "&RTP=" & Server.UrlEncode(CStr(ViewState("ID"))))
    End Sub

    ''' <summary>
    ''' Takes the choice off the product; the core deletes one of the product's own.
    ''' </summary>
    Private Sub dgChoices_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.DeleteCommand
        ' The grid is rebound at once, so the row positions match DataKeys again before the next
        ' command.
        CatalogServices.Products.RemoveProductChoice(CStr(ViewState("ID")), CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

    ''' <summary>
    ''' As on the choice editor, Update moves a choice up and Cancel moves it down.
    ''' </summary>
    Private Sub dgChoices_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.UpdateCommand
        ' Moving a choice changes which row each key sits in, so the grid is rebound immediately.
        ' Without that, the next click would act on a stale row index.
        CatalogServices.Products.MoveProductChoiceUp(CStr(ViewState("ID")), CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

    Private Sub dgChoices_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.CancelCommand
        ' This is the same steps as moving up, but in the other direction.
        CatalogServices.Products.MoveProductChoiceDown(CStr(ViewState("ID")), CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

End Class
