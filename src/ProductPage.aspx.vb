Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports Content = TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.Core.UIControls
Imports BVSoftware
Imports TorriTra.Utilities

Partial Class content_ProductPage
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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each permission check runs on every request, postbacks included, before anything is
        ' loaded or bound, and the page needs both the content and the navigation permission.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageContent)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageNavigation)
        ' Binding happens only on the first request; on postbacks the grid comes back from view
        ' state, and the command handlers below rebind it themselves after they change data.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            LoadColumns()
        End If
    End Sub

    Private Sub LoadColumns()
        Try
            ' Only blocks stored under column number 5 are shown here; the same number is passed
            ' to MoveUp, MoveDown and NewBlock, so all of them must change together.
            dgCol1.DataSource = ContentServices.HomepageBlocks.GetByColumn(5)
            dgCol1.DataBind()
        Catch ex As Exception
            ' A failed lookup is only written to the trace, which leaves the grid unbound while
            ' the rest of the page still renders.
            Trace.Warn(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a live preview of each block in the row's second cell (index 1), choosing which
    ''' controls to add by the block's type.
    ''' </summary>
    Private Sub dgCol1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCol1.ItemDataBound
        ' Header, footer and other row types carry no block and are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim W As Content.HomepageBlock
            W = e.Item.DataItem
            If Not W Is Nothing Then
                Select Case W.BlockType
                    Case HomepageBlockType.CategoryGrid
                        Try
                            ' Blocks with no items render nothing; BlockContent holds the column
                            ' count, and a non-numeric value makes CInt throw before any markup is
                            ' added, which the empty Catch absorbs.
                            If W.Items.Length > 0 Then
                                Dim columns As Integer = 1
                                columns = CInt(W.BlockContent)
                                e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                                ' Cell counts the position within the current row. With 5 items
                                ' and 2 columns, items 1 and 2 fill row one, item 3 pushes Cell to
                                ' 3, which starts a new row and resets it to 1, item 5 starts a
                                ' third row, and the padding loop then adds one empty cell so the
                                ' last row also has 2.
                                Dim Cell As Integer = 0
                                Dim iX As Integer
                                For iX = 0 To W.Items.Length - 1
                                    Cell = Cell + 1
                                    ' With a column count of zero or less this test holds for
                                    ' every item, so each item, the first included, opens a new
                                    ' row.
                                    If Cell > columns Then
                                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                        Cell = 1
                                    End If
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                                    Dim SCD As New SingleCategoryDisplay
                                    SCD.EnableViewState = False
                                    SCD.LoadCategory(CInt(W.Items(iX).ItemContent))
                                    e.Item.Cells(1).Controls.Add(SCD)
                                    SCD = Nothing
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                                Next
                                ' Pads the last row with blank cells up to the column count so
                                ' that every row has the same width.
                                Do While Cell < columns
                                    Cell = Cell + 1
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                                Loop
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                            End If
                        Catch ex As Exception
                        End Try
                    Case HomepageBlockType.HtmlRotator
                        e.Item.Cells(1).Text = "HTML Rotator"
                        Try
                            Dim lit As New Label
                            lit.EnableViewState = False
                            If W.Items.Length > 0 Then
                                ' One item is picked at random on each bind, using the last index
                                ' and 0 as the bounds, so reloading the page may show different
                                ' HTML.
                                Dim RN As Integer = RandomNumbers.RandomInteger(W.Items.Length - 1, 0)
                                lit.Text = W.Items(RN).ItemContent
                            End If
                            ' The label is added even when the block has no items, in which case
                            ' it stays empty.
                            e.Item.Cells(1).Controls.Add(lit)
                            lit = Nothing
                        Catch ex As Exception

                        End Try
                    Case HomepageBlockType.MailinglistSignup
                        Try
                            Dim li As New MailingListSignupForm
                            ' For this type BlockContent carries the list ID rather than a column
                            ' count; NewBlock seeds it with 0.
                            li.ListID = CInt(W.BlockContent)
                            e.Item.Cells(1).Controls.Add(li)
                            li = Nothing
                        Catch ex As Exception
                            'we do not want the site to go down because of an unforeseen error in the content
                        End Try
                    ' Uses the same row-wrapping and padding logic as the category grid, but each
                    ' item's content is passed to LoadProduct as a string, without conversion.
                    Case HomepageBlockType.ProductGrid
                        e.Item.Cells(1).Text = "Product Grid"
                        Try
                            If W.Items.Length > 0 Then
                                Dim columns As Integer = 1
                                columns = CInt(W.BlockContent)
                                e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                                Dim Cell As Integer = 0
                                Dim iX As Integer
                                For iX = 0 To W.Items.Length - 1
                                    Cell = Cell + 1
                                    If Cell > columns Then
                                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                        Cell = 1
                                    End If
                                    'Display
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                                    Dim SCD As New SingleProductDisplay
                                    SCD.EnableViewState = False
                                    SCD.LoadProduct(W.Items(iX).ItemContent)
                                    e.Item.Cells(1).Controls.Add(SCD)
                                    SCD = Nothing
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                                Next
                                Do While Cell < columns
                                    Cell = Cell + 1
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                                Loop
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                            End If
                        Catch ex As Exception
                        End Try
                    Case HomepageBlockType.RotatingCategory
                        e.Item.Cells(1).Text = "Category Rotator"
                        Try
                            If W.Items.Length > 0 Then
                                ' As with the HTML rotator, one item is chosen at random on each
                                ' bind, and it is shown with tiny images.
                                Dim RN As Integer = RandomNumbers.RandomInteger(W.Items.Length - 1, 0)
                                Dim SCD As New SingleCategoryDisplay
                                SCD.EnableViewState = False
                                SCD.UseTinyImages = True
                                SCD.LoadCategory(CInt(W.Items(RN).ItemContent))
                                e.Item.Cells(1).Controls.Add(SCD)
                                SCD = Nothing
                            End If

                        Catch ex As Exception
                        End Try
                    Case HomepageBlockType.RotatingProduct
                        e.Item.Cells(1).Text = "Product Rotator"
                        Try
                            If W.Items.Length > 0 Then
                                ' Uses the same random pick as the category rotator, but loads a
                                ' product instead of a category.
                                Dim RN As Integer = RandomNumbers.RandomInteger(W.Items.Length - 1, 0)
                                Dim SCD As New SingleProductDisplay
                                SCD.EnableViewState = False
                                SCD.UseTinyImages = True
                                SCD.LoadProduct(W.Items(RN).ItemContent)
                                e.Item.Cells(1).Controls.Add(SCD)
                                SCD = Nothing
                            End If

                        Catch ex As Exception
                        End Try
                    Case HomepageBlockType.SearchBox
                        Try
                            Dim FORM As New SearchBoxForm
                            e.Item.Cells(1).Controls.Add(FORM)
                            FORM = Nothing
                        Catch ex As Exception
                            'we do not want the site to go down because of an unforeseen error in the content block
                        End Try
                    ' These list controls take no block data and, unlike the cases above, are
                    ' added without a Try, so an error here is not absorbed.
                    Case HomepageBlockType.CategoryList
                        Dim catList As New UIControls.CategoryList
                        e.Item.Cells(1).Controls.Add(catList)
                        catList = Nothing
                    Case HomepageBlockType.CategoryList2
                        Dim catList As New CategoryList2
                        e.Item.Cells(1).Controls.Add(catList)
                        catList = Nothing
                    ' Unknown block types leave the cell exactly as it was bound.
                    Case Else
                        'do nothing
                End Select
            End If
        End If

    End Sub

#Region "Column One"
    ''' <summary>
    ''' The grid's Update command serves as Move Up for the block; the key comes from DataKeys at
    ''' the clicked row's index.
    ''' </summary>
    Private Sub dgCol1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.UpdateCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        ' Keys of 0 or less are ignored, and the grid is rebound either way so that the current
        ' order shows.
        If id > 0 Then
            ContentServices.HomepageBlocks.MoveUp(CStr(id), 5)
        End If
        LoadColumns()
    End Sub
    ''' <summary>
    ''' The Cancel command serves as Move Down, mirroring the Update handler.
    ''' </summary>
    Private Sub dgCol1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.CancelCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            ContentServices.HomepageBlocks.MoveDown(CStr(id), 5)
        End If
        LoadColumns()
    End Sub
    ''' <summary>
    ''' Redirects to the block editor and passes this page as RURL so the editor can return here; no
    ''' rebind is needed because the response ends.
    ''' </summary>
    Private Sub dgCol1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.EditCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & id & "&RURL=content_ProductPage.aspx")
        End If
    End Sub
    ''' <summary>
    ''' Deletes the block, then rebinds so that its row disappears.
    ''' </summary>
    Private Sub dgCol1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.DeleteCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            ContentServices.HomepageBlocks.Delete(id)
        End If
        LoadColumns()
    End Sub

    Private Sub btnNew1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew1.Click
        ' The dropdown's value must be the numeric value of a HomepageBlockType; a non-numeric
        ' value makes CInt throw.
        NewBlock(5, CType(CInt(lstCol1.SelectedValue), HomepageBlockType))
    End Sub
    ''' <summary>
    ''' Creates a block in the given column, then either opens the editor on it or, if creation
    ''' fails, just rebinds the grid.
    ''' </summary>
    Private Sub NewBlock(ByVal columnNumber As Integer, ByVal blockType As HomepageBlockType)
        Dim M As New HomepageBlock
        M.ColumnNumber = columnNumber
        ' Sets the default BlockContent: mailing list blocks hold a list ID, so they get 0, and
        ' every other type gets 2, which the grid types read as their column count.
        If blockType = HomepageBlockType.MailinglistSignup Then
            M.BlockContent = "0"
        Else
            M.BlockContent = "2"
        End If
        M.BlockType = blockType
        ' The seed item and the redirect below use M.ID as it stands after CreateNew returns True.
        If HomepageBlocks.CreateNew(M) Then
            Try
                ' Seeding an HTML rotator with one placeholder item gives it something to display;
                ' a failure here is ignored and the redirect still happens.
                If M.BlockType = HomepageBlockType.HtmlRotator Then
                    'create new default item so that the user has a starting point
                    Dim HTML As New HomepageBlockItem
                    HTML.BlockID = M.ID
                    HTML.ItemContent = "Your HTML Goes Here"
                    HomepageBlocks.AddItemToBlock(HTML, M.ID)
                End If
            Catch ex As Exception
            End Try
            ' Opens the editor on the new block, with this page as the return target.
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & M.ID & "&DOC=1&RURL=content_ProductPage.aspx")
        Else
            ' Creation failed, so the user stays on this page and the grid is rebound.
            LoadColumns()
        End If
    End Sub
#End Region

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

    End Sub


End Class
