' Lets an administrator manage the blocks on a three-column homepage: each column's blocks are
' loaded into their own DataGrid, and each row shows a live preview of the block. LoadColumns
' binds all three grids. The ItemDataBound handlers then build each preview from the block's type,
' its BlockContent and its Items. The grid commands move, edit or delete a block and then rebind
' all three columns so the new order shows. NewBlock creates a block from the column's type list
' and redirects to the block editor. The column number passed to every storage call must match the
' grid that raised the event.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.UIControls
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.Utilities

Public Class Content_Homepage
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    ''' <summary>
    ''' Each column has a grid, a block-type list and a "new" button whose numeric suffix is the
    ''' column number passed to HomepageBlocks.GetByColumn, MoveUp, MoveDown and NewBlock.
    ''' </summary>
    Protected WithEvents dgCol1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnUp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDown As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelete As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents btnNew1 As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Every value in the lstColN lists must be an integer that maps to a HomepageBlockType,
    ''' because the button handlers convert it with CInt before casting it.
    ''' </summary>
    Protected WithEvents lstCol1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents dgCol2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnNew2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstCol2 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents dgCol3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnNew3 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstCol3 As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Shows the error from LoadColumns or NewBlock on the page. NewBlock clears it before each
    ''' create attempt.
    ''' </summary>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Both permission checks run on every request, postbacks included, before any data is touched.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(RolePermission.SiteManager)
        SOLNOROStore.CheckThisPage(RolePermission.ContentManager)
        ' Binding happens only on first load. On a postback the grids keep their rows and DataKeys
        ' from view state, but ItemDataBound does not run again, so the previews it adds are gone
        ' until a handler calls LoadColumns.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            LoadColumns()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds all three column grids from storage. Each DataBind fires that grid's ItemDataBound
    ''' once per row, which builds the previews.
    ''' </summary>
    Private Sub LoadColumns()
        Try
            ' All three binds share one Try. If column 1 fails, columns 2 and 3 stay unbound for
            ' this request.
            dgCol1.DataSource = HomepageBlocks.GetByColumn(1)
            dgCol1.DataBind()

            dgCol2.DataSource = HomepageBlocks.GetByColumn(2)
            dgCol2.DataBind()

            dgCol3.DataSource = HomepageBlocks.GetByColumn(3)
            dgCol3.DataBind()

        Catch ex As Exception
            ' The error is shown to the user and logged. It is not rethrown, so the page still
            ' renders with whatever columns were bound.
            Me.msg.ShowException(ex)
            EventLog.LogEvent(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the preview in Cells(1) for one block in column 1. The dgCol2 and dgCol3 handlers are
    ''' the same code, so a change to any preview must be copied to all three to keep the columns
    ''' consistent.
    ''' </summary>
    Private Sub dgCol1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCol1.ItemDataBound
        ' Header, footer, separator and other non-data rows carry no HomepageBlock, so only Item
        ' and AlternatingItem rows are processed.
        If e.Item.ItemType <> ListItemType.Item And e.Item.ItemType <> ListItemType.AlternatingItem Then
            Return
        End If
        ' The grid's DataSource is the value from HomepageBlocks.GetByColumn, and each bound item
        ' is cast to HomepageBlock. A row with no data item is left untouched.
        Dim block As HomepageBlock = CType(e.Item.DataItem, HomepageBlock)
        If block Is Nothing Then Return

        ' Block types not listed here fall through, and the cell keeps whatever the grid template
        ' put in it.
        Select Case block.BlockType
            Case HomepageBlockType.CategoryGrid
                e.Item.Cells(1).Text = "Category Grid"
                ' Any error while building this preview is dropped. A bad block then shows only
                ' the caption or a half-built cell, and the rest of the column still binds.
                Try
                    ' An empty grid block gets only its caption; no table is started.
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        ' For grids, BlockContent holds the number of items per row. If it is not
                        ' numeric, CInt throws before any markup is added, and only the caption
                        ' shows.
                        columns = CInt(block.BlockContent)
                        ' The table opens with its first row already started, so the loop only has
                        ' to close and reopen rows.
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        ' colCount is the 1-based position in the current row. For example, with
                        ' columns = 2 and three items: item 1 gives colCount 1, item 2 gives 2,
                        ' and item 3 raises it to 3, which exceeds 2, so the row is closed and
                        ' item 3 starts a new row at position 1. If columns is 0 or negative,
                        ' every item, the first included, starts a new row.
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleCategoryDisplay
                            d.EnableViewState = False
                            ' Category items store a numeric category id in ItemContent. A
                            ' non-numeric value throws here, leaving the table unclosed in this
                            ' cell.
                            d.LoadCategory(CInt(block.Items(n).ItemContent))
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        ' Pads the last row with empty cells so it has the same width as the
                        ' others. Continuing the example, colCount 1 against columns 2 adds one
                        ' filler cell. When the last row is already full, nothing is added.
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.HtmlRotator
                ' One item is picked per bind, so each rebind of the page can preview a different
                ' item.
                e.Item.Cells(1).Text = "HTML Rotator"
                Try
                    ' The label is added even when the block has no items, so an empty rotator
                    ' shows just its caption.
                    Dim l As New Label
                    l.EnableViewState = False
                    If block.Items.Length > 0 Then
                        ' RandomNumbers.RandomInteger receives the last valid index and zero as
                        ' its bounds, and its result indexes block.Items directly.
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        ' Label.Text is rendered without encoding, so the item's HTML is previewed
                        ' as markup.
                        l.Text = block.Items(n).ItemContent
                    End If
                    e.Item.Cells(1).Controls.Add(l)
                    l = Nothing
                Catch ex As Exception
                End Try
            ' No caption is set for this type; the preview is the signup form itself.
            Case HomepageBlockType.MailingListSignup
                Try
                    Dim signup As New MailingListSignupForm
                    ' For this type, BlockContent holds the mailing list id rather than a column
                    ' count. NewBlock starts it at "0". A non-numeric value throws, and nothing is
                    ' added.
                    signup.ListID = CInt(block.BlockContent)
                    e.Item.Cells(1).Controls.Add(signup)
                    signup = Nothing
                Catch ex As Exception
                End Try
            ' Builds the same row layout as the category grid, including the padding of the last
            ' row, but with product displays.
            Case HomepageBlockType.ProductGrid
                e.Item.Cells(1).Text = "Product Grid"
                Try
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        columns = CInt(block.BlockContent)
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleProductDisplay
                            d.EnableViewState = False
                            ' Unlike categories, products are loaded by the ItemContent string as
                            ' stored, with no numeric conversion.
                            d.LoadProduct(block.Items(n).ItemContent)
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            ' Shows one category chosen the same way as in the HTML rotator, using tiny images for
            ' a compact preview.
            Case HomepageBlockType.CategoryRotator
                e.Item.Cells(1).Text = "Category Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleCategoryDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        ' A non-numeric category id throws, and the cell keeps only its caption.
                        d.LoadCategory(CInt(block.Items(n).ItemContent))
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            ' Works the same as the category rotator, but with a product loaded by its string key.
            Case HomepageBlockType.ProductRotator
                e.Item.Cells(1).Text = "Product Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleProductDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        d.LoadProduct(block.Items(n).ItemContent)
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            ' No caption and no block data are used; every search box block previews the same
            ' form.
            Case HomepageBlockType.SearchBox
                Try
                    Dim sb As New SearchBoxForm
                    e.Item.Cells(1).Controls.Add(sb)
                    sb = Nothing
                Catch ex As Exception
                End Try
            ' These two list types are the only cases without a Try. An exception here escapes the
            ' DataBind call into the catch in LoadColumns, which stops binding the remaining rows
            ' and any later columns.
            Case HomepageBlockType.CategoryList
                Dim list As New UIControls.CategoryList
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
            Case HomepageBlockType.CategoryList2
                Dim list As New CategoryList2
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' The grid's built-in Update command serves as "move up" for this column. Its partner, Cancel,
    ''' serves as "move down".
    ''' </summary>
    Private Sub dgCol1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.UpdateCommand
        ' DataKeys is restored from view state, so the id is available on postback even though
        ' ItemDataBound did not run. Ids of zero or less are ignored, but the grid is still
        ' rebound.
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveUp(CStr(id), 1)
        End If
        ' Rebinds every column, not only this one, so the new order and the previews that the
        ' postback dropped reappear.
        LoadColumns()
    End Sub

    ''' <summary>
    ''' The Cancel command serves as "move down". The id is passed as a string, together with this
    ''' grid's column number.
    ''' </summary>
    Private Sub dgCol1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.CancelCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveDown(CStr(id), 1)
        End If
        LoadColumns()
    End Sub

    ''' <summary>
    ''' Leaves the page for the block editor. Response.Redirect ends the request, so no rebind is
    ''' needed here.
    ''' </summary>
    Private Sub dgCol1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.EditCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & id)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the block by its numeric id, then rebinds so the row disappears from the grid.
    ''' </summary>
    Private Sub dgCol1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.DeleteCommand
        Dim id As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.Delete(id)
        End If
        LoadColumns()
    End Sub

    ''' <summary>
    ''' The selected list value becomes the new block's type. CType to an enum accepts any integer,
    ''' so a value with no matching HomepageBlockType still creates a block, which later falls
    ''' through every preview case.
    ''' </summary>
    Private Sub btnNew1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew1.Click
        NewBlock(1, CType(CInt(lstCol1.SelectedValue), HomepageBlockType))
    End Sub

    ''' <summary>
    ''' Creates a block at the given column, seeds its content, and sends the user to the editor. A
    ''' failed create keeps the user on this page with an error.
    ''' </summary>
    Private Sub NewBlock(ByVal columnNumber As Integer, ByVal blockType As HomepageBlockType)
        ' Clears any earlier message so that only the result of this attempt is shown.
        msg.Clear()
        Dim b As New HomepageBlock
        b.ColumnNumber = columnNumber
        ' BlockContent is overloaded by type. Signup blocks start with mailing list id 0; every
        ' other type starts at "2", which the grid previews read as two items per row.
        If blockType = HomepageBlockType.MailingListSignup Then
            b.BlockContent = "0"
        Else
            b.BlockContent = "2"
        End If
        b.BlockType = blockType
        ' b.ID is read after CreateNew returns True, so both the starter item and the redirect use
        ' the id that CreateNew left on b.
        If HomepageBlocks.CreateNew(b) Then
            Try
                ' A new HTML rotator gets one placeholder item, so the editor and the preview have
                ' content to show. A failure here is ignored, and the redirect still happens with
                ' an empty rotator.
                If b.BlockType = HomepageBlockType.HtmlRotator Then
                    Dim item As New HomepageBlockItem
                    item.BlockID = b.ID
                    item.ItemContent = "Your HTML Goes Here"
                    HomepageBlocks.AddItemToBlock(item, b.ID)
                End If
            Catch ex As Exception
            End Try
            ' The redirect ends the request. The extra DOC=1 parameter is the only thing that sets
            ' this link apart from the one the Edit command uses.
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & b.ID & "&DOC=1")
        Else
            ' No redirect on failure, so the columns are rebound here to restore the previews that
            ' this postback would otherwise lack.
            msg.ShowError("Couldn't create new block!")
            LoadColumns()
        End If
    End Sub

    ''' <summary>
    ''' Same preview builder as dgCol1_ItemDataBound, applied to column 2's rows.
    ''' </summary>
    Private Sub dgCol2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCol2.ItemDataBound
        If e.Item.ItemType <> ListItemType.Item And e.Item.ItemType <> ListItemType.AlternatingItem Then
            Return
        End If
        Dim block As HomepageBlock = CType(e.Item.DataItem, HomepageBlock)
        If block Is Nothing Then Return

        Select Case block.BlockType
            Case HomepageBlockType.CategoryGrid
                e.Item.Cells(1).Text = "Category Grid"
                Try
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        columns = CInt(block.BlockContent)
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleCategoryDisplay
                            d.EnableViewState = False
                            d.LoadCategory(CInt(block.Items(n).ItemContent))
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.HtmlRotator
                e.Item.Cells(1).Text = "HTML Rotator"
                Try
                    Dim l As New Label
                    l.EnableViewState = False
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        l.Text = block.Items(n).ItemContent
                    End If
                    e.Item.Cells(1).Controls.Add(l)
                    l = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.MailingListSignup
                Try
                    Dim signup As New MailingListSignupForm
                    signup.ListID = CInt(block.BlockContent)
                    e.Item.Cells(1).Controls.Add(signup)
                    signup = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.ProductGrid
                e.Item.Cells(1).Text = "Product Grid"
                Try
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        columns = CInt(block.BlockContent)
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleProductDisplay
                            d.EnableViewState = False
                            d.LoadProduct(block.Items(n).ItemContent)
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.CategoryRotator
                e.Item.Cells(1).Text = "Category Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleCategoryDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        d.LoadCategory(CInt(block.Items(n).ItemContent))
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.ProductRotator
                e.Item.Cells(1).Text = "Product Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleProductDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        d.LoadProduct(block.Items(n).ItemContent)
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.SearchBox
                Try
                    Dim sb As New SearchBoxForm
                    e.Item.Cells(1).Controls.Add(sb)
                    sb = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.CategoryList
                Dim list As New UIControls.CategoryList
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
            Case HomepageBlockType.CategoryList2
                Dim list As New CategoryList2
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Moves are scoped by column number 2, matching the grid that holds the row.
    ''' </summary>
    Private Sub dgCol2_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol2.UpdateCommand
        Dim id As Integer = CInt(dgCol2.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveUp(CStr(id), 2)
        End If
        LoadColumns()
    End Sub

    Private Sub dgCol2_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol2.CancelCommand
        Dim id As Integer = CInt(dgCol2.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveDown(CStr(id), 2)
        End If
        LoadColumns()
    End Sub

    Private Sub dgCol2_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol2.EditCommand
        Dim id As Integer = CInt(dgCol2.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & id)
        End If
    End Sub

    Private Sub dgCol2_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol2.DeleteCommand
        Dim id As Integer = CInt(dgCol2.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.Delete(id)
        End If
        LoadColumns()
    End Sub

    Private Sub btnNew2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew2.Click
        ' Creates a block in column 2 from the type chosen in lstCol2.
        NewBlock(2, CType(CInt(lstCol2.SelectedValue), HomepageBlockType))
    End Sub

    ''' <summary>
    ''' Same preview builder as dgCol1_ItemDataBound, applied to column 3's rows.
    ''' </summary>
    Private Sub dgCol3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCol3.ItemDataBound
        If e.Item.ItemType <> ListItemType.Item And e.Item.ItemType <> ListItemType.AlternatingItem Then
            Return
        End If
        Dim block As HomepageBlock = CType(e.Item.DataItem, HomepageBlock)
        If block Is Nothing Then Return

        Select Case block.BlockType
            Case HomepageBlockType.CategoryGrid
                e.Item.Cells(1).Text = "Category Grid"
                Try
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        columns = CInt(block.BlockContent)
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleCategoryDisplay
                            d.EnableViewState = False
                            d.LoadCategory(CInt(block.Items(n).ItemContent))
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.HtmlRotator
                e.Item.Cells(1).Text = "HTML Rotator"
                Try
                    Dim l As New Label
                    l.EnableViewState = False
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        l.Text = block.Items(n).ItemContent
                    End If
                    e.Item.Cells(1).Controls.Add(l)
                    l = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.MailingListSignup
                Try
                    Dim signup As New MailingListSignupForm
                    signup.ListID = CInt(block.BlockContent)
                    e.Item.Cells(1).Controls.Add(signup)
                    signup = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.ProductGrid
                e.Item.Cells(1).Text = "Product Grid"
                Try
                    If block.Items.Length > 0 Then
                        Dim columns As Integer = 1
                        columns = CInt(block.BlockContent)
                        e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                        Dim colCount As Integer = 0
                        For n As Integer = 0 To block.Items.Length - 1
                            colCount += 1
                            If colCount > columns Then
                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                colCount = 1
                            End If
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                            Dim d As New SingleProductDisplay
                            d.EnableViewState = False
                            d.LoadProduct(block.Items(n).ItemContent)
                            e.Item.Cells(1).Controls.Add(d)
                            d = Nothing
                            e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))
                        Next
                        Do Until colCount >= columns
                            colCount += 1
                            e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                        Loop
                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.CategoryRotator
                e.Item.Cells(1).Text = "Category Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleCategoryDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        d.LoadCategory(CInt(block.Items(n).ItemContent))
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.ProductRotator
                e.Item.Cells(1).Text = "Product Rotator"
                Try
                    If block.Items.Length > 0 Then
                        Dim n As Integer = RandomNumbers.RandomInteger(block.Items.Length - 1, 0)
                        Dim d As New SingleProductDisplay
                        d.EnableViewState = False
                        d.UseTinyImages = True
                        d.LoadProduct(block.Items(n).ItemContent)
                        e.Item.Cells(1).Controls.Add(d)
                        d = Nothing
                    End If
                Catch ex As Exception
                End Try
            Case HomepageBlockType.SearchBox
                Try
                    Dim sb As New SearchBoxForm
                    e.Item.Cells(1).Controls.Add(sb)
                    sb = Nothing
                Catch ex As Exception
                End Try
            Case HomepageBlockType.CategoryList
                Dim list As New UIControls.CategoryList
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
            Case HomepageBlockType.CategoryList2
                Dim list As New CategoryList2
                e.Item.Cells(1).Controls.Add(list)
                list = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Move up within column 3. As in the other columns, the rebind after the move refreshes all
    ''' three grids.
    ''' </summary>
    Private Sub dgCol3_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol3.UpdateCommand
        Dim id As Integer = CInt(dgCol3.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveUp(CStr(id), 3)
        End If
        LoadColumns()
    End Sub

    Private Sub dgCol3_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol3.CancelCommand
        Dim id As Integer = CInt(dgCol3.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.MoveDown(CStr(id), 3)
        End If
        LoadColumns()
    End Sub

    Private Sub dgCol3_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol3.EditCommand
        Dim id As Integer = CInt(dgCol3.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & id)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the block behind this column 3 row, then rebinds every column.
    ''' </summary>
    Private Sub dgCol3_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol3.DeleteCommand
        Dim id As Integer = CInt(dgCol3.DataKeys(e.Item.ItemIndex))
        If id > 0 Then
            HomepageBlocks.Delete(id)
        End If
        LoadColumns()
    End Sub

    ''' <summary>
    ''' Creates a block in column 3 from the type chosen in lstCol3. A non-numeric list value throws
    ''' before NewBlock runs.
    ''' </summary>
    Private Sub btnNew3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew3.Click
        NewBlock(3, CType(CInt(lstCol3.SelectedValue), HomepageBlockType))
    End Sub

End Class
