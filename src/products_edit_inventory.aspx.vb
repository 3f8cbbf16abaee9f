' Lets an administrator edit a product's inventory settings and a per-variant quantity and SKU
' grid. On the first request, Page_Load stores the product id and a same-host return URL in
' ViewState. On every request it reloads the product into the field p and rebuilds the variant
' grid, so the dynamic textboxes exist when the click handlers run. Only the first request fills
' the grid and fields from stored inventory. Saving writes the product fields and one inventory
' record per grid row, updates the product and then re-evaluates its inventory status.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog
Imports System.Web.UI.WebControls

Partial Class products_products_edit_inventory
    Inherits BaseAdminPage

#Region "Declarations"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Loaded afresh in Page_Load on every request, so the grid builders and save handlers, which
    ''' run after Load, all see the same product; it is Nothing when the id matches no product.
    ''' </summary>
    Private p As Product

    ''' <summary>
    ''' Kept in ViewState so a validated return address survives postbacks; reads as an empty string
    ''' when none was given, which sends the buttons to their default pages.
    ''' </summary>
    Private Property RedirectURL() As String
        Get
            If Me.ViewState("RedirectURL") Is Nothing Then
                Return String.Empty
            End If
            Return CType(Me.ViewState("RedirectURL"), String)
        End Get
        Set(ByVal Value As String)
            Me.ViewState("RedirectURL") = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'SecurityCheck
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CanRead)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CanModify)

        Dim sID As String

        ' The id and return URL are captured only on the first request; postbacks take them from
        ' ViewState.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription


            sID = Request.Params("id")
            Me.ViewState("EditID") = sID
            ' Only a URL that passes IsLocalUrl is kept; any other ReturnURL leaves RedirectURL
            ' empty.
            If Request.Params("ReturnURL") <> Nothing AndAlso IsLocalUrl(Request.Params("ReturnURL")) Then RedirectURL = Request.Params("ReturnURL")
        End If

        p = CatalogServices.Products.GetProductHeavy(Me.ViewState("EditID"), True)

        ' Runs on postbacks too, so the VariantQty and SKUField textboxes are recreated with the
        ' same IDs and hold the posted values when SaveInventoryKeys reads them.
        LoadProductChoices()

        If Not Page.IsPostBack Then

            If Not Request.Params("sm") Is Nothing Then
                msg.ShowOK("Settings Saved!")

            End If

            ' Each early return hides btnOK, and SaveSettings checks that visibility, so a later
            ' postback from the tab buttons writes nothing for a product that was blocked here.
            If p Is Nothing Then
                msg.ShowError("The product could not be found.")
                btnOK.Visible = False
                Return
            End If

            ' Product type -100 is refused with an informational message and no save button.
            If p.ProductTypeID = -100 Then
                msg.ShowInformation("Inventory information can not be set for Amazon.com products.")
                btnOK.Visible = False
                Return
            End If

            If WebAppSettings.DisableInventory Then
                msg.ShowInformation("Inventory has been disabled for this store. To activate inventory tracking go to Settings->Inventory")
                btnOK.Visible = False
                Return
            Else : btnOK.Visible = True

            End If


            ' Must follow LoadProductChoices, because it finds the textboxes that method created,
            ' by ID.
            AddInventoryLevelsToChoices()
            LoadInventoryLevels()

        End If
    End Sub

    Private Function IsLocalUrl(ByVal url As String) As Boolean
        If url Is Nothing Then Return False
        Dim candidate As String = url.Trim()
        ' Protocol-relative or backslash-led forms are rejected before parsing because they
        ' resolve to another host.
        If candidate.StartsWith("//") OrElse candidate.StartsWith("/\") OrElse candidate.StartsWith("\") Then Return False
        Try
            ' A relative candidate is resolved against the current request URL; an unparsable one
            ' throws UriFormatException and yields False.
            Dim target As New Uri(Request.Url, candidate)
            Return (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) AndAlso String.Compare(target.Host, Request.Url.Host, True) = 0
        Catch ex As UriFormatException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the product-level fields from p; it does nothing when the product was not found.
    ''' </summary>
    Private Sub LoadInventoryLevels()

        If Not p Is Nothing Then
            lblProductName.Text = p.ID & " " & p.ProductName
            AvailableQtyField.Text = p.InventoryAvailableQty
            LowStockNoticeField.Text = p.InventoryLowStockNotice

            ' Statuses other than these four leave the label text as it was.
            Select Case p.InventoryStatus
                Case Catalog.ProductInventoryStatus.Available
                    lblStatus.Text = "Available"
                Case Catalog.ProductInventoryStatus.BackOrderAvailable
                    lblStatus.Text = "Back-Ordered (user's can purchase)"
                Case Catalog.ProductInventoryStatus.BackOrderNotAvailable
                    lblStatus.Text = "Back-Ordered (user's can not purchase)"
                Case Catalog.ProductInventoryStatus.NotAvailableNotOnSite
                    lblStatus.Text = "Not Available (Not on Site)"
            End Select

            lstNotAvailableStatus.SelectByValue(CInt(p.InventoryNotAvailableStatus))


            NotAvailableMessageField.Text = p.InventoryNotAvailableMessage

        End If

    End Sub
    ''' <summary>
    ''' Returns to the main product editor for the same id unless a validated return URL was stored.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        If RedirectURL = String.Empty Then
            Response.Redirect("products_products_edit.aspx?id=" & Me.ViewState("EditID"))
        Else
            Response.Redirect(RedirectURL)
        End If
    End Sub
    ''' <summary>
    ''' Returns False, after showing an error, when a field such as the quantity is not a whole
    ''' number, since CInt throws. It also returns False without a message when the product update
    ''' fails. It returns True when nothing was saved because btnOK is hidden.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Try
            If btnOK.Visible Then
                If Not p Is Nothing Then
                    p.InventoryAvailableQty = CInt(AvailableQtyField.Text)
                    p.InventoryLowStockNotice = CInt(LowStockNoticeField.Text)
                    p.InventoryNotAvailableStatus = CInt(lstNotAvailableStatus.SelectedValue)
                    p.InventoryNotAvailableMessage = NotAvailableMessageField.Text

                    ' Variant inventory records are written before the product update, and the
                    ' status evaluation runs last so it sees both.
                    SaveInventoryKeys()

                    If Not CatalogServices.Products.Update(p) Then Return False

                    CatalogServices.Products.EvaluateInventoryStatusAndUpdate(p.ID)

                End If
            End If
            Return True
        Catch ex As Exception
            msg.ShowError("Settings could not be saved: " & ex.Message)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' After a successful save, the redirect reloads the page with sm=1 so the first-request path
    ''' shows the saved message and reloads the stored values.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOK.Click
        msg.Clear()
        If Me.Page.IsValid Then
            If SaveSettings() Then
                If RedirectURL = String.Empty Then
                    Response.Redirect("products_products_edit_inventory.aspx?id=" & Me.ViewState("EditID") & "&sm=1")
                Else
                    Response.Redirect(RedirectURL)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tab buttons save silently; the result is ignored and no redirect follows.
    ''' </summary>
    Private Sub producttabs_ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles producttabs.ButtonClicked
        SaveSettings()
    End Sub


    ''' <summary>
    ''' Clearing first keeps rows from being duplicated if the grid is rebuilt within one request.
    ''' </summary>
    Private Sub LoadProductChoices()
        tblOptions.Rows.Clear()
        AddGridHeader(p, tblOptions)
        AddVariants(p, tblOptions)
    End Sub

    ''' <summary>
    ''' Builds the header with one cell per select-list or radio-list choice, in choice order,
    ''' followed by Qty and SKU. This matches the column order of AddRowToTable, where the last two
    ''' cells hold the quantity and SKU textboxes that SaveInventoryKeys locates by position.
    ''' </summary>
    Private Sub AddGridHeader(ByVal p As Product, ByRef t As Table)
        Dim tc As TableCell
        Dim tcID As TableCell
        Dim tr As TableRow
        Dim i As Integer

        Try
            If Not p Is Nothing AndAlso Not p.Choices Is Nothing Then
                tr = New TableRow
                For i = 0 To p.Choices.Length - 1
                    If p.Choices(i).TypeCode = Catalog.ProductChoiceType.SelectList Or p.Choices(i).TypeCode = Catalog.ProductChoiceType.RadioButtonList Then
                        tc = New TableCell
                        tc.EnableViewState = True
                        tc.Text = p.Choices(i).DisplayName
                        tc.CssClass = "Header"
                        tr.Cells.Add(tc)
                        tc = Nothing
                    End If
                Next

                Dim tcQty As New TableCell
                tcQty.CssClass = "Header"
                tcQty.EnableViewState = True
                tcQty.Text = "Qty"
                tr.Cells.Add(tcQty)
                tcQty = Nothing

                tcID = New TableCell
                tcID.CssClass = "Header"
                tcID.EnableViewState = True
                tcID.Text = "SKU"
                tr.Cells.Add(tcID)

                t.Rows.Add(tr)
            End If
        Catch ex As Exception
            msg.ShowError(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Collects the list-type choices and starts the recursion that emits one row per combination
    ''' of their items.
    ''' </summary>
    Private Sub AddVariants(ByVal p As Product, ByRef t As Table)
        If p Is Nothing Then Exit Sub
        Dim i, totalRows As Integer
        Dim htVariants As New Hashtable
        Dim currentValues() As String
        Dim currentIndexes() As Integer

        If p.Choices Is Nothing OrElse p.Choices.Length <= 0 Then Exit Sub
        For i = 0 To p.Choices.Length - 1
            If p.Choices(i).TypeCode = Catalog.ProductChoiceType.SelectList Or p.Choices(i).TypeCode = Catalog.ProductChoiceType.RadioButtonList Then
                ' Maps variant position 0, 1, 2… to the choice's index in p.Choices, so the
                ' recursion can skip non-list choices.
                htVariants.Add(htVariants.Count, i)
            End If
        Next

        ' One slot per list-type choice; with none, both arrays are empty and ProcessChoices adds
        ' no rows.
        ReDim currentValues(htVariants.Count - 1)
        ReDim currentIndexes(htVariants.Count - 1)

        ProcessChoices(0, p, htVariants, t, currentValues, currentIndexes, totalRows)


    End Sub
    ''' <summary>
    ''' Depth-first over the list-type choices: each level fills its slot with one non-null item's
    ''' text and ID, then recurses, and the deepest level adds a row. For example, choices with 2
    ''' and 3 non-null items give 6 rows. totalRows is ByRef, so rows are numbered across the whole
    ''' recursion.
    ''' </summary>
    Private Sub ProcessChoices(ByVal currentIndex As Integer, ByVal p As Product, ByRef variants As Hashtable, ByRef t As Table, ByRef currentValues() As String, ByRef currentIndexes() As Integer, ByRef totalRows As Integer)
        Dim i As Integer
        For i = 0 To p.Choices(CType(variants(currentIndex), Integer)).Items.Length - 1

            If Not p.Choices(CType(variants(currentIndex), Integer)).Items(i).NullItem Then
                ' Stops before any row is added when there are no list-type choices.
                If currentValues.Length < 1 OrElse currentIndexes.Length < 1 Then Exit For
                If currentIndex < currentValues.Length Then
                    currentValues(currentIndex) = p.Choices(CType(variants(currentIndex), Integer)).Items(i).DisplayText
                End If
                If currentIndex < currentIndexes.Length Then
                    currentIndexes(currentIndex) = p.Choices(CType(variants(currentIndex), Integer)).Items(i).ID
                End If


                If currentIndex = variants.Count - 1 Then
                    totalRows += 1
                    AddRowToTable(t, currentValues, currentIndexes, totalRows)

                Else
                    ProcessChoices(currentIndex + 1, p, variants, t, currentValues, currentIndexes, totalRows)
                End If
            End If
        Next


    End Sub


    ''' <summary>
    ''' The row's key comes from the combination's item IDs, so the same combination gets the same
    ''' textbox IDs on every request. Quantity defaults to 0 and SKU to empty until
    ''' AddInventoryLevelsToChoices fills them.
    ''' </summary>
    Private Sub AddRowToTable(ByRef t As Table, ByRef values() As String, ByRef indexes() As Integer, ByVal totalRows As Integer)
        Dim i As Integer
        Dim tr As New TableRow
        Dim tc, tcID As TableCell
        Dim tcSKU As TableCell
        Dim tbxRow As TextBox
        Dim tbxSKU As TextBox
        Dim sRowKey As String

        For i = 0 To values.Length - 1
            tc = New TableCell
            tc.Text = values(i)
            tc.EnableViewState = False

            ' Odd rows get "Item" and even rows "AlternateItem"; row 1 is "Item" and row 2
            ' "AlternateItem".
            If totalRows Mod 2 = 0 Then
                tc.CssClass = "AlternateItem"
            Else
                tc.CssClass = "Item"
            End If
            tr.Cells.Add(tc)
            tc = Nothing
        Next

        sRowKey = CatalogServices.ProductChoices.GenerateInventoryKeyForItemIDs(indexes)


        'set qty
        tcID = New TableCell
        tcID.EnableViewState = False
        tbxRow = New TextBox
        tbxRow.EnableViewState = True
        ' The "VariantQty" prefix is 10 characters long, which SaveInventoryKeys strips to recover
        ' the key.
        tbxRow.ID = "VariantQty" & sRowKey
        tbxRow.Columns = 5
        tbxRow.Text = 0
        tcID.Controls.Add(tbxRow)

        If totalRows Mod 2 = 0 Then
            tcID.CssClass = "AlternateItem"
        Else
            tcID.CssClass = "Item"
        End If

        tr.Cells.Add(tcID)

        'set sku
        tcSKU = New TableCell
        tcSKU.EnableViewState = True
        tbxSKU = New TextBox
        tbxSKU.EnableViewState = True
        tbxSKU.ID = "SKUField" & sRowKey
        tbxSKU.Columns = 10
        tbxSKU.Text = ""
        tcSKU.Controls.Add(tbxSKU)
        If totalRows Mod 2 = 0 Then
            tcSKU.CssClass = "AlternateItem"
        Else
            tcSKU.CssClass = "Item"
        End If
        tr.Cells.Add(tcSKU)


        t.Rows.Add(tr)



    End Sub

    ''' <summary>
    ''' Copies stored quantity and SKU into the matching textboxes; stored keys with no matching row
    ''' in the current grid are skipped.
    ''' </summary>
    Private Sub AddInventoryLevelsToChoices()

        Dim inv() As TorriTra.IXNOTRO.Core.Catalog.ProductInventoryKey
        inv = CatalogServices.ProductInventory.GetInventoryForProduct(p.ID)
        If inv Is Nothing Then Exit Sub

        Dim i As Integer
        For i = 0 To inv.Length - 1
            Dim tbxSKU As TextBox
            Dim TbxQty As TextBox
            TbxQty = Me.FindControl("VariantQty" & inv(i).InventoryKey)
            If Not TbxQty Is Nothing Then
                TbxQty.Text = inv(i).Qty
            End If
            TbxQty = Nothing
            tbxSKU = Me.FindControl("SKUField" & inv(i).InventoryKey)
            If Not tbxSKU Is Nothing Then
                tbxSKU.Text = inv(i).SKU
            End If
        Next

        inv = Nothing

    End Sub

    ''' <summary>
    ''' Walks every grid row, takes the second-to-last and last cells as the quantity and SKU
    ''' textboxes, and writes one inventory record per row. The header row has no controls in those
    ''' cells, so it produces no record.
    ''' </summary>
    Private Sub SaveInventoryKeys()
        Dim i, ivQty As Integer
        Dim tbxQty As TextBox
        Dim sVariantKey As String
        Dim tbxSKU As TextBox

        For i = 0 To tblOptions.Rows.Count - 1
            ivQty = 0
            sVariantKey = String.Empty
            If tblOptions.Rows(i).Cells(tblOptions.Rows(i).Cells.Count - 2).Controls.Count > 0 Then
                tbxQty = CType(tblOptions.Rows(i).Cells(tblOptions.Rows(i).Cells.Count - 2).Controls(0), TextBox)
            End If
            If tblOptions.Rows(i).Cells(tblOptions.Rows(i).Cells.Count - 1).Controls.Count > 0 Then
                tbxSKU = CType(tblOptions.Rows(i).Cells(tblOptions.Rows(i).Cells.Count - 1).Controls(0), TextBox)
            End If

            If Not tbxQty Is Nothing AndAlso Not tbxSKU Is Nothing Then
                ' Integer.Parse throws on non-numeric quantity text; the exception reaches
                ' SaveSettings, which reports it.
                ivQty = Integer.Parse(tbxQty.Text)
                sVariantKey = tbxSKU.Text.Trim
                ' A blank SKU is stored as the product id instead.
                If sVariantKey.Length < 1 Then sVariantKey = Me.ViewState("EditID")

                Dim s As String = tbxQty.ID
                ' Removing 10 characters turns "VariantQty" followed by the key into the bare key,
                ' for example "VariantQty" & "12" becomes "12".
                s = s.Remove(0, 10)
                CatalogServices.ProductInventory.CreateNew(Me.ViewState("EditID"), s, ivQty, sVariantKey)

            End If
        Next

    End Sub
End Class
