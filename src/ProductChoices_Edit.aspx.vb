' An admin page that edits one product choice, named by the ID query parameter. It shows only the
' panels that fit the choice's type, writes the edited fields back, and manages the choice's item
' list: editing, deleting, reordering and adding items. Page_Load copies the query parameters into
' ViewState on the first request and reloads the choice into c on every request, before any click
' handler runs. OK saves the choice and redirects, Cancel may delete the choice first, and the
' grid's Cancel and Update commands move an item down or up.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog

Public Class Products_ProductChoices_Edit
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnOK As System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkTextWrap As System.Web.UI.WebControls.CheckBox
    Protected WithEvents PropertyNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DisplayNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextRowsField As System.Web.UI.WebControls.TextBox
    Protected WithEvents TextColumnsField As System.Web.UI.WebControls.TextBox
    Protected WithEvents HtmlField As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlHtmlArea As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlTextBox As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlColumns As System.Web.UI.WebControls.Panel
    Protected WithEvents dgItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlItems As System.Web.UI.WebControls.Panel
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents WebPageMessage1 As TorriTra.WebControls.WebPageMessage
    Protected WithEvents chkRequired As System.Web.UI.WebControls.CheckBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the choice loaded in Page_Load. It is refilled on every request rather than kept
    ''' between requests, and the code guards against it being Nothing before reading its fields.
    ''' </summary>
    Dim c As ProductChoice

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Two separate permission checks run for the same page, one after the other.
        SOLNOROStore.CheckThisPage(Security.RolePermission.Catalog)
        SOLNOROStore.CheckThisPage(Security.RolePermission.Campaign)
        ' The query string is read only on the first request, so postbacks use the copies held in
        ' ViewState.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            If Not Request.Params("ID") Is Nothing Then
                ViewState("ID") = Request.Params("ID")
            Else
                ' A missing ID becomes 0, and LoadProduct and SaveSettings treat 0 as "no choice"
                ' and skip all their work. A supplied ID is kept as a string, and the later "> 0"
                ' tests compare it through late-bound conversion, so "12" > 0 is True.
                ViewState("ID") = 0
            End If
            If Not Request.Params("RTP") Is Nothing Then
                ViewState("ProductID") = Request.Params("RTP")
            Else
                ' Stored as the string "0" because RedirectOnComplete and the grid handlers
                ' compare against "0" to decide whether to return to a product page.
                ViewState("ProductID") = "0"
            End If
            If Not Request.Params("DOC") Is Nothing Then
                ViewState("DeleteOnCancel") = Request.Params("DOC")
            Else
                ' Only a value equal to 1 makes btnCancel delete the choice; any other value, or a
                ' missing one, keeps it.
                ViewState("DeleteOnCancel") = 0
            End If
        End If

        ' Runs on postbacks too, so the click handlers see the stored choice, and SaveSettings
        ' then overwrites its fields from the form.
        c = CatalogServices.ProductChoices.GetProductChoice(CInt(ViewState("ID")))
        If Not Page.IsPostBack Then
            ' Filling the form only on the first request keeps a postback from replacing what the
            ' user typed with the stored values.
            LoadProduct()
            LoadItems()
        End If
    End Sub


    Private Sub LoadProduct()

        If ViewState("ID") > 0 Then
            If Not c Is Nothing Then


                PropertyNameField.Text = c.PropertyName
                DisplayNameField.Text = c.DisplayName
                TextColumnsField.Text = c.TextColumns
                TextRowsField.Text = c.TextRows
                chkTextWrap.Checked = c.TextWrap
                If c.IsShared Then
                    WebPageMessage1.ShowWarning("<b>Shared Choice</b><br>This is a shared choice. Any changes made will affect all products that share this choice.")
                Else
                    WebPageMessage1.Clear()
                End If
                HtmlField.Text = c.Html


                ' Types with items show the item grid. CheckBoxes, RadioButtons and TextBox also
                ' show the columns panel, and Html shows only the HTML area. A type not listed
                ' leaves the panels as the markup declares them.
                Select Case c.TypeCode
                    Case ProductChoiceType.Html
                        Me.pnlColumns.Visible = False
                        Me.pnlHtmlArea.Visible = True
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = False
                    Case ProductChoiceType.CheckBox
                        Me.pnlColumns.Visible = False
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = True
                    Case ProductChoiceType.CheckBoxes
                        Me.pnlColumns.Visible = True
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = True
                    Case ProductChoiceType.MultiSelectList
                        Me.pnlColumns.Visible = False
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = True
                    Case ProductChoiceType.RadioButtons
                        Me.pnlColumns.Visible = True
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = True
                    Case ProductChoiceType.SelectList
                        Me.pnlColumns.Visible = False
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = False
                        Me.pnlItems.Visible = True
                    Case ProductChoiceType.TextBox
                        Me.pnlColumns.Visible = True
                        Me.pnlHtmlArea.Visible = False
                        Me.pnlTextBox.Visible = True
                        Me.pnlItems.Visible = False
                        ' For the TextBox type, the Html property holds the marker "REQUIRED"
                        ' instead of markup, and SaveSettings writes it back in the same form.
                        If c.Html = "REQUIRED" Then
                            Me.chkRequired.Checked = True
                        Else
                            Me.chkRequired.Checked = False
                        End If

                End Select
            End If
        End If
    End Sub

    Private Sub ReloadItems()

        If Not c Is Nothing Then

            ' Fetches the items again because the c.Items loaded in Page_Load still reflect the
            ' list before the delete or move that just ran.
            c.Items = CatalogServices.ProductChoicesItems.GetItemsForChoice(c.ID)
            LoadItems()
        End If
    End Sub
    Private Sub LoadItems()

        If Not c Is Nothing Then

            ' The grid's DataKeys, filled by this bind, are what the command handlers use to find
            ' the item ID of a clicked row.
            dgItems.DataSource = c.Items
            dgItems.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the stored ID is not positive or no choice was found; otherwise it
    ''' returns the result of Update. CInt throws on empty or non-numeric text in the rows or
    ''' columns boxes, for example "" or "abc".
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Dim savedok As Boolean = False
        If ViewState("ID") > 0 Then
            If Not c Is Nothing Then


                c.PropertyName = Me.PropertyNameField.Text
                c.DisplayName = Me.DisplayNameField.Text
                c.TextColumns = CInt(Me.TextColumnsField.Text)
                c.TextRows = CInt(Me.TextRowsField.Text)
                c.TextWrap = Me.chkTextWrap.Checked
                If c.TypeCode = ProductChoiceType.TextBox Then
                    If Me.chkRequired.Checked Then
                        c.Html = "REQUIRED"
                    Else
                        c.Html = ""
                    End If
                Else
                    ' Types other than TextBox save the HTML box with surrounding whitespace
                    ' trimmed.
                    c.Html = Me.HtmlField.Text.Trim
                End If

                savedok = CatalogServices.ProductChoices.Update(c)

            End If
        End If
        Return savedok
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Me.msg.Clear()
        ' A query value of "1" from the first request converts and matches here, so the choice is
        ' deleted before leaving the page.
        If ViewState("DeleteOnCancel") = 1 Then
            CatalogServices.ProductChoices.Delete(CInt(ViewState("ID")))
        End If
        ' CheckForParentProduct.
        RedirectOnComplete()
    End Sub

    Private Sub RedirectOnComplete()
        ' Returns to the owning product's choice page when a product ID was supplied; otherwise it
        ' goes back to the general choice list.
        If ViewState("ProductID") <> "0" Then
            Response.Redirect("Products_Products_Edit_Choices.aspx?ID=" & Server.UrlEncode(ViewState("ProductID")))
        Else
            Response.Redirect("Products_ProductChoices.aspx")
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        Me.msg.Clear()
        ' Redirects only after a successful save; on failure the page stays as it is, and no
        ' message is set here.
        If SaveSettings() = True Then
            RedirectOnComplete()
        End If
    End Sub

    Private Sub dgItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgItems.ItemDataBound
        ' Only data rows are changed; header, footer and other row types pass through untouched.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim rowview As ProductChoiceItem = CType(e.Item.DataItem, ProductChoiceItem)
            If rowview.Selected Then
                ' Cell index 2 shows a check image for selected items, so the column order in the
                ' grid must keep that column third.
                e.Item.Cells(2).Text = "<img src=""../images/resources/Check.gif"" width=""20"" height=""20"" alt=""Shared"" border=""0"">"
            Else
                e.Item.Cells(2).Text = "&nbsp;"
            End If
            rowview = Nothing
        End If
    End Sub

    Private Sub dgItems_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.EditCommand
        ' The key stored for the clicked row is read as the item ID.
        Dim itmID As Integer = CType(dgItems.DataKeys(e.Item.ItemIndex), Integer)
        If ViewState("ProductID") <> "0" Then
            ' Passes the choice ID and, when present, the product ID, so the item page knows both
            ' the parent choice and the product to return to.
            Response.Redirect("Products_ProductChoices_EditItem.aspx?ID=" & itmID & "&CID=" & c.ID & "&RTP=" & Server.UrlEncode(ViewState("ProductID")))
        Else
            Response.Redirect("Products_ProductChoices_EditItem.aspx?ID=" & itmID & "&CID=" & c.ID)
        End If
    End Sub

    Private Sub dgItems_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.DeleteCommand
        Dim itmID As Integer = CType(dgItems.DataKeys(e.Item.ItemIndex), Integer)
        CatalogServices.ProductChoicesItems.Delete(itmID)
        ReloadItems()
    End Sub

    Private Sub dgItems_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.CancelCommand
        Dim itmID As Integer = CType(dgItems.DataKeys(e.Item.ItemIndex), Integer)
        ' The grid's Cancel command is reused to move the item one place down within this choice.
        CatalogServices.ProductChoicesItems.MoveDown(itmID, c.ID)
        ReloadItems()
    End Sub
    Private Sub dgItems_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.UpdateCommand
        Dim itmID As Integer = CType(dgItems.DataKeys(e.Item.ItemIndex), Integer)
        ' The grid's Update command is reused to move the item one place up within this choice.
        CatalogServices.ProductChoicesItems.MoveUp(itmID, c.ID)
        ReloadItems()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        ' Saves pending edits to the choice before leaving the page. The result is ignored, so the
        ' new item is still created even if the save fails.
        SaveSettings()
        '' Add a new item to the list
        Dim newChoice As New ProductChoiceItem
        newChoice.ChoiceID = Me.c.ID
        newChoice.DisplayText = "New Item"
        newChoice.DisplayValue = "New Item"
        newChoice.CostAdjustment = 0
        newChoice.PriceAdjustment = 0
        newChoice.ImageURL = ""
        newChoice.Selected = False
        ' Every new item starts with sort order 1.
        newChoice.SortOrder = 1
        newChoice.NullItem = False
        ' The item ID read after CreateNew goes into the URL. DOC=1 is passed along, the same flag
        ' this page checks before deleting on cancel.
        If CatalogServices.ProductChoicesItems.CreateNew(newChoice) Then
            If ViewState("ProductID") <> "0" Then
                Response.Redirect("Products_ProductChoices_EditItem.aspx?ID=" & newChoice.ID & "&CID=" & Me.c.ID & "&DOC=1&RTP=" & Server.UrlEncode(ViewState("ProductID")))
            Else
                Response.Redirect("Products_ProductChoices_EditItem.aspx?ID=" & newChoice.ID & "&CID=" & Me.c.ID & "&DOC=1")
            End If
        End If
    End Sub


End Class
