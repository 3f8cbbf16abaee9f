Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog

''' <summary>
''' A product property's name, display name and type, and for a multiple-choice property its
''' choices and default. newmode=1 marks one just created, which cancelling removes.
''' </summary>
Public Class Products_ProductProperties_Edit
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents PropertyNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DisplayNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstProductType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents pnlChoices As System.Web.UI.WebControls.Panel
    Protected WithEvents dgChoices As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NewChoiceField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddChoice As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' lstDefault is bound with choice IDs as its values, so a drop-down property's DefaultValue
    ''' holds a choice ID, not a choice name.
    ''' </summary>
    Protected WithEvents lstDefault As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOK As System.Web.UI.WebControls.ImageButton

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.SiteSetup)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageCatalogContent)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            ' Val reads the leading number of the id parameter. For example, "12abc" gives 12 and
            ' a non-numeric id gives 0. The handlers below read the ID only from view state.
            ViewState("ID") = CInt(Val(Request.Params("id")))
            ' Only the exact value "1" turns on new mode. It is kept so that btnCancel_Click knows
            ' whether to delete the property.
            ViewState("NewMode") = (Request.Params("newmode") = "1")
            Dim p As ProductProperty = CatalogServices.ProductProperties.GetProperty(CInt(ViewState("ID")))
            If p Is Nothing Then
                msg.ShowError("Couldn't load the property.")
            Else
                PropertyNameField.Text = p.PropertyName
                DisplayNameField.Text = p.DisplayName
                ' The type list's values are the enum's integer values, so the stored type is
                ' selected by its number.
                lstProductType.SelectedValue = CStr(CInt(p.TypeCode))
                ' The choices are bound before the default is selected, because lstDefault has no
                ' items until LoadChoices fills it.
                LoadChoices()
                lstDefault.SelectByValue(p.DefaultValue)
            End If
        End If
        ' This runs on every request, so after each postback the choices panel follows the type
        ' currently selected in the list.
        pnlChoices.Visible = (lstProductType.SelectedValue = CStr(CInt(ProductPropertyType.DropDown)))
    End Sub

    Private Sub LoadChoices()
        ' The grid and the default list are bound from the same table, so both show the same
        ' choices.
        Dim dt As DataTable = CatalogServices.ProductProperties.GetChoices(CInt(ViewState("ID")))
        dgChoices.DataSource = dt
        dgChoices.DataBind()
        ' The current selection is read before rebinding and applied again afterwards, so adding
        ' or moving a choice keeps the default picked in the list.
        Dim selected As String = lstDefault.SelectedValue
        lstDefault.DataSource = dt
        lstDefault.DataTextField = "ChoiceName"
        lstDefault.DataValueField = "ID"
        lstDefault.DataBind()
        lstDefault.SelectByValue(selected)
    End Sub

    Private Sub btnAddChoice_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddChoice.Click
        ' A blank or whitespace-only entry adds nothing, but the choices are still reloaded.
        If NewChoiceField.Text.Trim.Length > 0 Then
            ' A choice is written to the store at once, not on OK, so it is kept even if OK is
            ' never pressed.
            CatalogServices.ProductProperties.AddChoice(CInt(ViewState("ID")), NewChoiceField.Text.Trim)
            NewChoiceField.Text = ""
        End If
        LoadChoices()
    End Sub

    Private Sub dgChoices_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.DeleteCommand
        ' The clicked row's position picks that choice's ID out of DataKeys.
        CatalogServices.ProductProperties.DeleteChoice(CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

    ''' <summary>
    ''' As on the choice editor, Update moves a choice up and Cancel moves it down.
    ''' </summary>
    Private Sub dgChoices_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.UpdateCommand
        ' Both moves pass the property ID along with the choice ID, and the lists are rebound
        ' afterwards to show the new order.
        CatalogServices.ProductProperties.MoveChoiceUp(CInt(ViewState("ID")), CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

    Private Sub dgChoices_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgChoices.CancelCommand
        CatalogServices.ProductProperties.MoveChoiceDown(CInt(ViewState("ID")), CInt(dgChoices.DataKeys(e.Item.ItemIndex)))
        LoadChoices()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        Dim p As ProductProperty = CatalogServices.ProductProperties.GetProperty(CInt(ViewState("ID")))
        ' If the property can no longer be loaded, OK does nothing and shows no message.
        If p Is Nothing Then Return
        p.PropertyName = PropertyNameField.Text.Trim
        p.DisplayName = DisplayNameField.Text.Trim
        p.TypeCode = CType(CInt(lstProductType.SelectedValue), ProductPropertyType)
        ' The default is written only for a DropDown property. For any other type, the stored
        ' default is left as it was.
        If p.TypeCode = ProductPropertyType.DropDown Then p.DefaultValue = lstDefault.SelectedValue
        If CatalogServices.ProductProperties.UpdateProperty(p) Then
            Response.Redirect("Products_ProductProperties.aspx")
        Else
            msg.ShowError("Couldn't save the property.")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Only a property opened with newmode=1 is deleted. An existing property is left as
        ' stored, but any choices added, deleted or moved here have already been saved.
        If CBool(ViewState("NewMode")) Then
            CatalogServices.ProductProperties.DeleteProperty(CInt(ViewState("ID")))
        End If
        Response.Redirect("Products_ProductProperties.aspx")
    End Sub

End Class
