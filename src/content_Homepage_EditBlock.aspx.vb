Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.ContentServices

''' <summary>
''' Edits one content block (content_Homepage_EditBlock.aspx?id=, DOC=1 for a block just added,
''' RURL= the page to go back to, content_Homepage.aspx when absent): the setting its type reads
''' from BlockContent (items per row for grids, the list for a sign-up form) and its items, which
''' are edited on content_Homepage_EditBlockItem.aspx. Cancelling a new block removes it.
''' </summary>
Partial Public Class content_Homepage_EditBlock
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lblBlockType As System.Web.UI.WebControls.Label
    Protected WithEvents trColumns As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ColumnsField As System.Web.UI.WebControls.TextBox
    Protected WithEvents trMailingList As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lstMailingList As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents pnlItems As System.Web.UI.WebControls.Panel
    Protected WithEvents dgItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnAddItem As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' Both permissions are checked on every request. On the first request the block named by id is
    ''' loaded, and a missing block returns to RURL or content_Homepage.aspx. Its type is then shown
    ''' by name, the setting row for that type is filled and shown, and its items are listed when
    ''' the type has any.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageContent)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageNavigation)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            Dim b As HomepageBlock = HomepageBlocks.GetByID(BlockID)
            If b Is Nothing Then ReturnToPage()
            ' Each type by the name the Add Block lists give it.
            Dim names As String() = {"", "HTML Rotator", "Category Grid", "Mailing List Signup", "Product Grid", "Category Rotator", "Product Rotator", "Search Box", "Category List", "Category List (current category)"}
            ' The type number indexes the names array, whose entry 0 is empty. Type 4 shows as
            ' Product Grid, while 0 or a number past the end, such as 12, shows the number itself.
            lblBlockType.Text = If(b.BlockType > 0 AndAlso b.BlockType < names.Length, names(b.BlockType), b.BlockType.ToString())
            ' Grids keep their items-per-row count as text in BlockContent; a sign-up block keeps
            ' the mailing list ID there instead.
            Select Case b.BlockType
                Case HomepageBlockType.CategoryGrid, HomepageBlockType.ProductGrid
                    ColumnsField.Text = b.BlockContent
                Case HomepageBlockType.MailingListSignup
                    lstMailingList.DataSource = ContactServices.MailingLists.GetLists()
                    lstMailingList.DataTextField = "Name"
                    lstMailingList.DataValueField = "ID"
                    lstMailingList.DataBind()
                    lstMailingList.SelectByValue(b.BlockContent)
            End Select
            ' btnSave_Click decides which setting to write from these two rows' visibility, so
            ' they must match the type shown here.
            trColumns.Visible = (b.BlockType = HomepageBlockType.CategoryGrid Or b.BlockType = HomepageBlockType.ProductGrid)
            trMailingList.Visible = (b.BlockType = HomepageBlockType.MailingListSignup)
            ' Rotators and grids show their items; the other types have none.
            Select Case b.BlockType
                Case HomepageBlockType.HtmlRotator, HomepageBlockType.CategoryGrid, HomepageBlockType.ProductGrid, HomepageBlockType.CategoryRotator, HomepageBlockType.ProductRotator
                    pnlItems.Visible = True
                    LoadItems()
                Case Else
                    pnlItems.Visible = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' CStr(CInt(Val(...))) turns the id query value into plain digits: 12abc gives 12, and a
    ''' non-numeric id gives 0.
    ''' </summary>
    Private ReadOnly Property BlockID() As String
        Get
            Return CStr(CInt(Val(Request.QueryString("id"))))
        End Get
    End Property

    Private Sub LoadItems()
        dgItems.DataSource = HomepageBlockItems.GetForBlock(BlockID)
        dgItems.DataBind()
    End Sub

    ' The item editor comes back here; RURL is passed on so that this page can go back in turn.
    Private Function ItemEditorUrl(ByVal itemID As Integer) As String
        ' RURL is URL-encoded so that its own query string stays one value inside this link
        ' instead of adding parameters to it.
        Dim url As String = "content_Homepage_EditBlockItem.aspx?ID=" & itemID & "&BlockID=" & BlockID
        If Request.QueryString("RURL") IsNot Nothing Then url &= "&RURL=" & Server.UrlEncode(Request.QueryString("RURL"))
        Return url
    End Function

    Private Sub ReturnToPage()
        ' Both redirects end the response, so code after a call to this method does not run.
        If Request.QueryString("RURL") Is Nothing Then
            Response.Redirect("content_Homepage.aspx", True)
        Else
            Response.Redirect(Request.QueryString("RURL"), True)
        End If
    End Sub

    Private Sub dgItems_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.ItemCommand
        ' The grid's DataKeys give the clicked item's ID. Edit leaves the page. The move and
        ' delete commands change the stored items, and the grid is bound again below so that it
        ' shows the new order or the removal.
        Dim itemID As Integer = CInt(dgItems.DataKeys(e.Item.ItemIndex))
        Select Case e.CommandName
            Case "Edit"
                Response.Redirect(ItemEditorUrl(itemID), True)
            Case "MoveUp"
                HomepageBlockItems.MoveUp(CStr(itemID), CInt(BlockID))
            Case "MoveDown"
                HomepageBlockItems.MoveDown(CStr(itemID), CInt(BlockID))
            Case "Delete"
                HomepageBlockItems.Delete(itemID)
        End Select
        LoadItems()
    End Sub

    Private Sub btnAddItem_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddItem.Click
        Dim item As New HomepageBlockItem
        ' The redirect uses item.ID as it stands once AddItemToBlock has returned True; on False
        ' no item editor is opened.
        If HomepageBlocks.AddItemToBlock(item, CInt(BlockID)) Then
            ' DOC=1 has the item editor remove the item again when it is cancelled.
            Response.Redirect(ItemEditorUrl(item.ID) & "&DOC=1", True)
        Else
            msg.ShowError("Couldn't add a new item!")
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' A block that no longer loads is not saved, and the page returns all the same.
        Dim b As HomepageBlock = HomepageBlocks.GetByID(BlockID)
        If b IsNot Nothing Then
            If trColumns.Visible Then
                ' Val reads the leading digits, so 3abc saves 3. A value of 0, a blank field or
                ' text without a leading number is refused, and nothing is saved.
                If CInt(Val(ColumnsField.Text)) < 1 Then
                    msg.ShowError("Please enter the number of items per row.")
                    Return
                End If
                b.BlockContent = CStr(CInt(Val(ColumnsField.Text)))
            ElseIf trMailingList.Visible And lstMailingList.SelectedValue <> "" Then
                b.BlockContent = lstMailingList.SelectedValue
            End If
            HomepageBlocks.Update(b)
        End If
        ReturnToPage()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Any DOC value, not only 1, marks the block as newly added, so cancelling deletes it
        ' before returning.
        If Request.QueryString("DOC") IsNot Nothing Then
            HomepageBlocks.Delete(CInt(BlockID))
        End If
        ReturnToPage()
    End Sub

End Class
