' Lets an administrator manage the content blocks stored under column number 4. It lists them in a
' grid, renders each block's live content into the grid's second cell, and offers move up, move
' down, edit, delete and create actions. Page_Load checks permissions and binds the grid once per
' fresh request through LoadColumns, and every handler that changes data calls LoadColumns again
' so the grid shows the new state. dgCol1_ItemDataBound picks the rendering by block type and
' reads BlockContent and Items differently for each type. Creating or editing a block leaves this
' page through a redirect to the block editor, with a return address that points back here.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.Utilities
Imports TorriTra.IXNOTRO.Core.Content
Imports Content = TorriTra.IXNOTRO.Core.Content
Imports System.Web.UI.HtmlControls
Imports TorriTra.IXNOTRO.Core.UIControls
Imports TorriTra.IXNOTRO.Core.Security

''' <summary>
''' The column number 4 is hard coded in the load, move and create calls, so all of them must change
''' together for this page to target another column.
''' </summary>
Public Class content_CategoryPage
    Inherits BaseAdminPage
    ''' <summary>
    ''' Its selected value is converted to an integer and used as the block type when a new block is
    ''' created.
    ''' </summary>
    Protected WithEvents lstCol1 As System.Web.UI.WebControls.DropDownList
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    ''' <summary>
    ''' Grid of blocks whose DataKeys hold each row's block ID, which the command handlers read by
    ''' row index.
    ''' </summary>
    Protected WithEvents dgCol1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnNew1 As System.Web.UI.WebControls.ImageButton

#Region "  Web Form Designer Generated Code  "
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
        'Put user code to initialize the page here

        SOLNOROStore.CheckThisPage(RolePermission.BVAdmin_View)
        SOLNOROStore.CheckThisPage(RolePermission.BVAdmin_Admin_ContentPages_View)

        ' The grid is bound only on the first request; on postbacks the command handlers rebind it
        ' themselves after changing data.
        If Me.Page.IsPostBack = False Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            Me.LoadColumns()

        End If

    End Sub

    Private Sub LoadColumns()

        ' Any failure in fetching or binding is only written to the trace, which leaves the grid
        ' empty instead of failing the page.
        Try
            dgCol1.DataSource = HomepageBlocks.GetByColumn(4)
            dgCol1.DataBind()
        Catch ex As Exception
            Trace.Warn(ex.Message)
        End Try

    End Sub

    Private Sub dgCol1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCol1.ItemDataBound

        ' Header, footer and other row types carry no block and are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then

            ' DataItem is one HomepageBlock from the list that GetByColumn returned in
            ' LoadColumns.
            Dim homeBlock As HomepageBlock = e.Item.DataItem

            If homeBlock IsNot Nothing Then

                Select Case homeBlock.BlockType

                    ' Lays out one category display per item in a table whose width in cells comes
                    ' from BlockContent, and each item's ItemContent must convert to a category
                    ' ID.
                    Case Content.HomepageBlockType.ContentMultiX

                        Try
                            If homeBlock.Items.Length > 0 Then

                                Dim numCols As Integer = 1
                                ' BlockContent holds the column count; a non-numeric value throws
                                ' here, and the empty Catch leaves the cell without a table.
                                numCols = CInt(homeBlock.BlockContent)

                                e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))

                                Dim currentColumn As Integer = 0
                                Dim i As Integer
                                For i = 0 To homeBlock.Items.Length - 1

                                    ' Worked example: with 3 columns and 5 items, items 1 to 3
                                    ' fill the first row. Item 4 pushes currentColumn to 4, which
                                    ' closes the row and restarts at 1, and item 5 lands in column
                                    ' 2.
                                    currentColumn += 1

                                    If currentColumn > numCols Then
                                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                        currentColumn = 1
                                    End If

                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                                    Dim cat As SingleCategoryDisplay = New SingleCategoryDisplay

                                    cat.EnableViewState = False
                                    cat.LoadCategory(CInt(homeBlock.Items(i).ItemContent))

                                    e.Item.Cells(1).Controls.Add(cat)
                                    cat = Nothing

                                    e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))

                                Next

                                ' Pads the last row with empty cells up to numCols. In the example
                                ' above, one filler cell follows item 5, so both rows have 3
                                ' cells.
                                Do While currentColumn < numCols
                                    currentColumn += 1
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                                Loop

                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))

                            End If
                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.HTMLRotator

                        ' This case and the grid and rotator cases below set a caption first and
                        ' then add child controls to the same cell.
                        e.Item.Cells(1).Text = "HTML Rotator"

                        Try
                            Dim label As Label = New Label
                            label.EnableViewState = False
                            If homeBlock.Items.Length > 0 Then
                                ' Picks one item at random on each bind, so a different item may
                                ' appear on each refresh; the bounds passed are the last index and
                                ' 0.
                                Dim item As Integer = TorriTra.Utilities.RandomNumbers.RandomInteger(homeBlock.Items.Length - 1, 0)
                                label.Text = homeBlock.Items(item).ItemContent

                            End If
                            ' The label is added even when the block has no items, in which case
                            ' it is empty.
                            e.Item.Cells(1).Controls.Add(label)
                            label = Nothing

                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.NewsLetterTextbox

                        Try
                            Dim signup As MailingListSignupForm = New MailingListSignupForm
                            ' For this type BlockContent holds the mailing list ID, not a column
                            ' count, and NewBlock starts it at 0.
                            signup.ListID = CInt(homeBlock.BlockContent)
                            e.Item.Cells(1).Controls.Add(signup)
                            signup = Nothing
                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.ProductGrid

                        e.Item.Cells(1).Text = "Product Grid"

                        Try
                            If homeBlock.Items.Length > 0 Then

                                Dim numCols As Integer = 1
                                ' Same row-wrapping layout as the category grid, but ItemContent
                                ' is passed to LoadProduct as a string instead of being converted
                                ' to an integer.
                                numCols = CInt(homeBlock.BlockContent)

                                e.Item.Cells(1).Controls.Add(New LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))

                                Dim currentColumn As Integer = 0
                                Dim i As Integer
                                For i = 0 To homeBlock.Items.Length - 1

                                    currentColumn += 1

                                    If currentColumn > numCols Then
                                        e.Item.Cells(1).Controls.Add(New LiteralControl("</tr><tr>"))
                                        currentColumn = 1
                                    End If

                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td align=center valign=top>"))
                                    Dim cat As SingleProductDisplay = New SingleProductDisplay

                                    cat.EnableViewState = False
                                    cat.LoadProduct(homeBlock.Items(i).ItemContent)

                                    e.Item.Cells(1).Controls.Add(cat)
                                    cat = Nothing

                                    e.Item.Cells(1).Controls.Add(New LiteralControl("</td>"))

                                Next

                                Do While currentColumn < numCols
                                    currentColumn += 1
                                    e.Item.Cells(1).Controls.Add(New LiteralControl("<td>&nbsp;</td>"))
                                Loop

                                e.Item.Cells(1).Controls.Add(New LiteralControl("</tr></table>"))

                            End If
                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.CategoryRotator

                        e.Item.Cells(1).Text = "Category Rotator"

                        Try
                            If homeBlock.Items.Length > 0 Then
                                Dim item As Integer = TorriTra.Utilities.RandomNumbers.RandomInteger(homeBlock.Items.Length - 1, 0)
                                Dim cat As SingleCategoryDisplay = New SingleCategoryDisplay

                                cat.EnableViewState = False
                                ' The rotators use the tiny image mode, which the grid layouts
                                ' leave unset.
                                cat.UseTinyImages = True
                                cat.LoadCategory(CInt(homeBlock.Items(item).ItemContent))

                                e.Item.Cells(1).Controls.Add(cat)
                                cat = Nothing
                            End If
                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.ProductRotator

                        e.Item.Cells(1).Text = "Product Rotator"
                        Try
                            If homeBlock.Items.Length > 0 Then
                                Dim item As Integer = TorriTra.Utilities.RandomNumbers.RandomInteger(homeBlock.Items.Length - 1, 0)

                                Dim prod As SingleProductDisplay = New SingleProductDisplay
                                prod.EnableViewState = False
                                prod.UseTinyImages = True
                                prod.LoadProduct(homeBlock.Items(item).ItemContent)

                                e.Item.Cells(1).Controls.Add(prod)
                                prod = Nothing

                            End If

                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.SearchBox
                        Try
                            Dim box As SearchBoxForm = New SearchBoxForm
                            e.Item.Cells(1).Controls.Add(box)
                            box = Nothing
                        Catch ex As Exception
                        End Try

                    Case Content.HomepageBlockType.CategoryList

                        ' The two category list types take no settings from the block and are not
                        ' wrapped in Try, so an error here reaches the page.
                        Dim cl As UIControls.CategoryList = New UIControls.CategoryList
                        e.Item.Cells(1).Controls.Add(cl)
                        cl = Nothing

                    Case Content.HomepageBlockType.CategoryList2

                        Dim cl As CategoryList2 = New CategoryList2
                        e.Item.Cells(1).Controls.Add(cl)
                        cl = Nothing

                    ' Blocks with no type render nothing in the cell.
                    Case Content.HomepageBlockType.None

                End Select

            End If

        End If

    End Sub

    ''' <summary>
    ''' The grid's Update command serves as move up and Cancel serves as move down; both act within
    ''' column 4 and then rebind.
    ''' </summary>
    Private Sub dgCol1_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.UpdateCommand
        ' The ID > 0 check skips rows whose key is zero or negative, but the grid is still rebound
        ' afterwards.
        Dim ID As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If ID > 0 Then
            HomepageBlocks.MoveUp(ID, 4)
        End If
        Me.LoadColumns()
    End Sub

    Private Sub dgCol1_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.CancelCommand
        Dim ID As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If ID > 0 Then
            HomepageBlocks.MoveDown(ID, 4)
        End If
        Me.LoadColumns()
    End Sub

    ''' <summary>
    ''' Edit leaves this page, and RURL tells the editor where to return.
    ''' </summary>
    Private Sub dgCol1_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.EditCommand
        Dim ID As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If ID > 0 Then
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & ID & "&RURL=content_CategoryPage.aspx")
        End If
    End Sub

    Private Sub dgCol1_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCol1.DeleteCommand
        ' Deletes by block ID alone, without the column number, then rebinds so the row
        ' disappears.
        Dim ID As Integer = CInt(dgCol1.DataKeys(e.Item.ItemIndex))
        If ID > 0 Then
            HomepageBlocks.Delete(ID)
        End If
        Me.LoadColumns()
    End Sub

    Private Sub btnNew1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew1.Click
        ' The block type comes from the drop-down's value, so those values must match
        ' HomepageBlockType numbers.
        Me.NewBlock(4, CInt(lstCol1.SelectedValue))
    End Sub

    ''' <summary>
    ''' Saves a new block in the given column and redirects to the editor on success; on failure it
    ''' only rebinds the grid.
    ''' </summary>
    Private Sub NewBlock(ByVal columnNumber As Integer, ByVal blockType As HomepageBlockType)

        Dim home As HomepageBlock = New HomepageBlock

        home.ColumnNumber = columnNumber
        ' Newsletter blocks start with list ID 0, and every other type starts with BlockContent 2,
        ' which the grid layouts read as two columns.
        If blockType = HomepageBlockType.NewsLetterTextbox Then
            home.BlockContent = 0
        Else
            home.BlockContent = 2
        End If
        home.BlockType = blockType
        ' home.ID is read after this call by both the item insert and the redirect.
        If HomepageBlocks.CreateNew(home) Then

            Try
                ' Seeds one placeholder item so the new block has content to show and edit; if
                ' this fails, the error is swallowed and the redirect still happens.
                If home.BlockType = 1 Then
                    ' HTML Rotator. Insert dummy block.
                    Dim homeItem As HomepageBlockItem = New HomepageBlockItem
                    homeItem.BlockID = home.ID
                    homeItem.ItemContent = "Your HTML Goes Here"
                    HomepageBlocks.AddItemToBlock(homeItem, home.ID)
                End If
            Catch ex As Exception
            End Try

            ' DOC=1 is added only on this path, not on the grid's edit path.
            Response.Redirect("content_Homepage_EditBlock.aspx?id=" & home.ID & "&DOC=1" & "&RURL=content_CategoryPage.aspx")
        Else
            Me.LoadColumns()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

    End Sub

End Class
