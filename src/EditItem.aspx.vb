' An admin page for editing one product choice item. On the first request it stores the ID, CID,
' DOC and RTP query values in ViewState, loads the item and fills the form. Every later postback
' reloads the item from the stored ID so the button handlers work on a fresh copy. OK writes the
' fields back and updates the item, Cancel may delete it, and both return to the choice edit page.
' For table-type choices the form switches to a SKU mode in which the price adjustment field of
' the item holds a quantity.
Imports TorriTra.IXNOTRO.Core

Public Class Products_ProductChoices_EditItem
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOK As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DisplayTextField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DisplayValueField As System.Web.UI.WebControls.TextBox
    Protected WithEvents PriceAdjustmentField As System.Web.UI.WebControls.TextBox
    Protected WithEvents CostAdjustmentField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkSelected As System.Web.UI.WebControls.CheckBox
    Protected WithEvents ImageURLField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents WeightAdjustmentField As System.Web.UI.WebControls.TextBox
    Protected WithEvents ShippingCostAdjustmentField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkNullItem As System.Web.UI.WebControls.CheckBox
    Protected WithEvents trPriceAdjustment As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trCostAdjustment As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trWeightAdjustment As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trShipCost As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trSKU As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblValue As System.Web.UI.WebControls.Label
    Protected WithEvents btnSelect As System.Web.UI.WebControls.ImageButton
    Protected WithEvents QuantityField As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Required by the Web Form Designer.
        InitializeComponent()
    End Sub

    Protected WithEvents ProductPicker1 As ProductPicker

#End Region

    ''' <summary>
    ''' The item being edited, fetched again in every Page_Load; LoadItem and SaveSettings both skip
    ''' their work when it is Nothing.
    ''' </summary>
    Dim pci As Catalog.ProductChoiceItem

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SystemAdmin)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CatalogAdmin)
        ' Query values are read only on the first request; ViewState carries them across
        ' postbacks, with 0 or "0" as defaults when a parameter is absent.
        If Not Me.Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            If Not (Request.Params("ID") Is Nothing) Then
                ViewState("ID") = Request.Params("ID")
            Else
                ViewState("ID") = 0
            End If
            If Not (Request.Params("CID") Is Nothing) Then
                ViewState("ChoiceID") = Request.Params("CID")
            Else
                ViewState("ChoiceID") = "0"
            End If
            If Not (Request.Params("DOC") Is Nothing) Then
                ViewState("DeleteOnCancel") = Request.Params("DOC")
            Else
                ViewState("DeleteOnCancel") = 0
            End If
            If Not (Request.Params("RTP") Is Nothing) Then
                ViewState("ProductID") = Request.Params("RTP")
            Else
                ViewState("ProductID") = "0"
            End If

        End If

        ' Runs on postbacks too, and Load comes before the button click events, so SaveSettings
        ' and the handlers always see the current item.
        pci = CatalogServices.ProductChoicesItems.GetProductChoiceItem(ViewState("ID"))

        If Not Me.Page.IsPostBack Then

            ' Filling the form only on the first request keeps a postback from overwriting what
            ' the user typed.
            LoadItem()
        End If
    End Sub

    Private Sub LoadItem()

        If Not pci Is Nothing Then
            DisplayTextField.Text = pci.DisplayText
            DisplayValueField.Text = pci.DisplayValue
            chkSelected.Checked = pci.Selected
            ImageURLField.Text = pci.ImageURL
            PriceAdjustmentField.Text = pci.PriceAdjustment
            CostAdjustmentField.Text = pci.CostAdjustment
            ShippingCostAdjustmentField.Text = pci.ShippingCostAdjustment
            WeightAdjustmentField.Text = pci.WeightAdjustment
            chkNullItem.Checked = pci.NullItem
            Dim PC As New Catalog.ProductChoice
            PC = CatalogServices.ProductChoices.GetProductChoice(pci.ChoiceID)
            If Not PC Is Nothing Then
                ' Table-based choice types hide the price, cost, weight and shipping rows and show
                ' the SKU row instead. Row visibility is kept in control state, so SaveSettings
                ' can test trSKU.Visible on a later postback.
                Select Case PC.TypeCode
                    Case Catalog.ProductChoiceType.AccessoryTables, _
                         Catalog.ProductChoiceType.OptionBasedAccessoryTable, _
                         Catalog.ProductChoiceType.OptionBasedSKUTable
                        trShipCost.Visible = False
                        trPriceAdjustment.Visible = False
                        trCostAdjustment.Visible = False
                        trWeightAdjustment.Visible = False


                        trSKU.Visible = True
                        lblValue.Text = "Accessory Product SKU"

                        ' In SKU mode the stored price adjustment is shown as a quantity; a stored
                        ' value of 0 or less is shown as 1.
                        QuantityField.Text = pci.PriceAdjustment
                        If Convert.ToInt32(QuantityField.Text) < 1 Then
                            QuantityField.Text = 1
                        End If


                    Case Else
                        trShipCost.Visible = True
                        trPriceAdjustment.Visible = True
                        trCostAdjustment.Visible = True
                        trWeightAdjustment.Visible = True

                        trSKU.Visible = False
                        lblValue.Text = "Value"

                End Select

            End If
        End If
    End Sub

    Private Function SaveSettings() As Boolean
        Dim ret As Boolean = False
        ' A missing ID defaults to 0, so no item is updated and the function returns False, which
        ' keeps the user on the page.
        If Me.ViewState("ID") > 0 Then
            If Not pci Is Nothing Then
                pci.DisplayText = DisplayTextField.Text.Trim
                pci.DisplayValue = DisplayValueField.Text.Trim
                pci.Selected = chkSelected.Checked
                pci.ImageURL = ImageURLField.Text.Trim
                ' Every text field is trimmed before it is copied onto the item.
                pci.PriceAdjustment = PriceAdjustmentField.Text.Trim
                pci.CostAdjustment = CostAdjustmentField.Text.Trim
                pci.ShippingCostAdjustment = ShippingCostAdjustmentField.Text.Trim
                pci.WeightAdjustment = WeightAdjustmentField.Text.Trim
                pci.NullItem = chkNullItem.Checked

                ' This runs after the price adjustment field is copied, so in SKU mode the
                ' quantity replaces it. The quantity text is not trimmed.
                If trSKU.Visible Then
                    pci.PriceAdjustment = QuantityField.Text
                End If
                ' The result of Update decides whether btnOK_Click redirects; on False the page
                ' stays as it is.
                ret = CatalogServices.ProductChoicesItems.Update(pci)

            End If
        End If
        Return ret
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        msg.Clear()
        ' DeleteOnCancel holds the raw DOC text or 0, and VB's loose comparison makes "1" match,
        ' so the item is removed before leaving. Any other value, or no DOC parameter, keeps the
        ' item.
        If ViewState("DeleteOnCancel") = 1 Then
            CatalogServices.ProductChoicesItems.Delete(ViewState("ID"))
        End If
        ' The redirect runs whether or not a delete took place.
        RedirectOnComplete()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        msg.Clear()
        If SaveSettings() Then
            RedirectOnComplete()
        End If
    End Sub

    Private Sub RedirectOnComplete()
        ' RTP is passed back URL-encoded only when one was supplied, so the choice page gets the
        ' same product context. The choice ID is appended as it was received.
        If ViewState("ProductID") <> "0" Then
            Response.Redirect("Products_ProductChoices_Edit.aspx?ID=" & ViewState("ChoiceID") & "&RTP=" & Server.UrlEncode(ViewState("ProductID")))
        Else
            Response.Redirect("Products_ProductChoices_Edit.aspx?ID=" & ViewState("ChoiceID"))
        End If
    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelect.Click

        ' Only the first product chosen in the picker is used, as the accessory SKU shown in the
        ' value field. Further selections are ignored, and the field is left unchanged when
        ' nothing is selected.
        If ProductPicker1.SelectedProducts.Count > 0 Then
            DisplayValueField.Text = ProductPicker1.SelectedProducts.Item(0)
        End If
    End Sub
End Class
