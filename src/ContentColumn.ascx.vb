' Renders one numbered column of homepage blocks into a placeholder on every page load, including
' postbacks. Page_Load passes ColumnNumber to LoadColumn, which fetches that column's
' HomepageBlock array. For each block, LoadColumn opens a HomepageBlock div, adds markup or child
' controls chosen by BlockType, and closes the div. Grid blocks read their column count from
' BlockContent and lay their items out in a table, while random blocks show one item picked from
' the block's Items. ColumnNumber must be set before the Load event, because that is when it is
' read.
Option Explicit On 

Public Class ContentColumn
    Inherits System.Web.UI.UserControl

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

    ''' <summary>
    ''' Every control that LoadColumn builds is added here, and this class adds nothing else to it.
    ''' </summary>
    Protected WithEvents phColumn As System.Web.UI.WebControls.PlaceHolder

    ''' <summary>
    ''' Defaults to 0, so a control whose ColumnNumber is never set loads whatever GetByColumn
    ''' returns for column 0.
    ''' </summary>
    Private _ColumnNumber As Integer = 0

    Public Property ColumnNumber() As Integer
        Get
            Return _ColumnNumber
        End Get
        Set(ByVal Value As Integer)
            _ColumnNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' This runs on postbacks too, so the blocks are rebuilt on each request instead of being
    ''' restored; that is why the dynamic children turn off view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadColumn(_ColumnNumber)
    End Sub

    Private Sub LoadColumn(ByVal col As Integer)

        ' A Nothing result renders nothing at all, and an empty array likewise adds no divs.
        Dim blocks As TorriTra.IXNOTRO.Core.Content.HomepageBlock() = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlocks.GetByColumn(col)

        If Not blocks Is Nothing Then
            Dim i As Integer
            Dim x As Integer
            Dim cid As Integer
            Dim columns As Integer
            Dim sd As TorriTra.IXNOTRO.Core.UIControls.SingleCategoryDisplay
            Dim lit As Web.UI.WebControls.Literal
            Dim spd As TorriTra.IXNOTRO.Core.UIControls.SingleProductDisplay
            Dim hb As TorriTra.IXNOTRO.Core.Content.HomepageBlock
            ' Each block gets its own div even when BlockType matches no Case below, and in that
            ' case the div stays empty.
            For i = 0 To blocks.Length - 1
                hb = blocks(i)
                phColumn.Controls.Add(New Web.UI.LiteralControl("<div class=""HomepageBlock"">"))
                Select Case hb.BlockType

                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.AllCategories
                        Try
                            If hb.Items.Length > 0 Then
                                columns = 1
                                ' If BlockContent does not convert to an integer, CInt throws
                                ' before the table opens, and the outer Catch leaves this block's
                                ' div empty. Example: five items with columns = 2 give x = 1, 2;
                                ' then 3 > 2 starts a new row and resets x to 1, so the rows hold
                                ' a b / c d / e. After the loop x = 1, so one filler cell
                                ' completes the last row.
                                columns = CInt(hb.BlockContent)
                                phColumn.Controls.Add(New Web.UI.LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                                x = 0
                                For cid = 0 To hb.Items.Length - 1
                                    x = x + 1
                                    ' With columns at zero or less, the first item already exceeds
                                    ' it, so an empty first row is emitted and every item sits in
                                    ' a row of its own.
                                    If x > columns Then
                                        phColumn.Controls.Add(New Web.UI.LiteralControl("</tr><tr>"))
                                        x = 1
                                    End If
                                    phColumn.Controls.Add(New Web.UI.LiteralControl("<td align=center valign=top>"))

                                    sd = New TorriTra.IXNOTRO.Core.UIControls.SingleCategoryDisplay
                                    sd.EnableViewState = False
                                    ' A category that fails to load is traced and skipped, but its
                                    ' td is still emitted, so the grid keeps its shape with an
                                    ' empty cell.
                                    Try
                                        sd.LoadCategory(CInt(hb.Items(cid).ItemContent))
                                        phColumn.Controls.Add(sd)
                                    Catch itemEx As Exception
                                        System.Diagnostics.Trace.WriteLine(itemEx.ToString(), "ContentColumn")
                                    End Try
                                    sd = Nothing

                                    phColumn.Controls.Add(New Web.UI.LiteralControl("</td>"))
                                Next
                                ' Pads the final row with blank cells up to columns, so it has as
                                ' many cells as the full rows.
                                Do While x < columns
                                    x = x + 1
                                    phColumn.Controls.Add(New Web.UI.LiteralControl("<td>&nbsp;</td>"))
                                Loop
                                phColumn.Controls.Add(New Web.UI.LiteralControl("</tr></table>"))
                            End If
                        Catch ex As Exception
                        End Try

                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.CustomHtml
                        Try
                            lit = New Web.UI.WebControls.Literal
                            lit.EnableViewState = False
                            ' With no items the Literal is still added, but empty. Otherwise one
                            ' item is chosen by RandomInteger, given the last index and zero, and
                            ' its content is written out as the block's markup.
                            If hb.Items.Length > 0 Then
                                cid = TorriTra.Utilities.RandomNumbers.RandomInteger(hb.Items.Length - 1, 0)
                                lit.Text = hb.Items(cid).ItemContent
                            End If
                            phColumn.Controls.Add(lit)
                            lit = Nothing
                        Catch ex As Exception
                        End Try

                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.MailingListSignupForm
                        Try
                            Dim msb As New TorriTra.IXNOTRO.Core.UIControls.MailingListSignupForm
                            ' Here BlockContent holds the list ID; if it doesn't convert, the
                            ' Catch drops the form and the div stays empty.
                            msb.ListID = CInt(hb.BlockContent)
                            phColumn.Controls.Add(msb)
                            msb = Nothing
                        Catch ex As Exception
                        End Try

                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.LastViewedProducts
                        Try
                            If hb.Items.Length > 0 Then
                                columns = 1
                                columns = CInt(hb.BlockContent)
                                phColumn.Controls.Add(New Web.UI.LiteralControl("<table width=100% border=0 cellspacing=0 cellpadding=0><tr>"))
                                x = 0
                                ' Unlike the category grid there is no per-item Try, so an
                                ' exception from LoadProduct ends the whole block at the outer
                                ' Catch, after whatever cells were already added.
                                For cid = 0 To hb.Items.Length - 1
                                    x = x + 1
                                    If x > columns Then
                                        phColumn.Controls.Add(New Web.UI.LiteralControl("</tr><tr>"))
                                        x = 1
                                    End If
                                    phColumn.Controls.Add(New Web.UI.LiteralControl("<td align=center valign=top>"))

                                    spd = New TorriTra.IXNOTRO.Core.UIControls.SingleProductDisplay
                                    spd.EnableViewState = False
                                    ' ItemContent goes to LoadProduct as it stands, without the
                                    ' CInt that the category cases apply.
                                    spd.LoadProduct(hb.Items(cid).ItemContent)
                                    phColumn.Controls.Add(spd)
                                    spd = Nothing

                                    phColumn.Controls.Add(New Web.UI.LiteralControl("</td>"))
                                Next
                                Do While x < columns
                                    x = x + 1
                                    phColumn.Controls.Add(New Web.UI.LiteralControl("<td>&nbsp;</td>"))
                                Loop
                                phColumn.Controls.Add(New Web.UI.LiteralControl("</tr></table>"))
                            End If
                        Catch ex As Exception
                        End Try

                    ' This uses the same random pick as CustomHtml and shows the category with
                    ' tiny images; with no items, nothing is added inside the div.
                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.RandomCategory
                        Try
                            If hb.Items.Length > 0 Then
                                cid = TorriTra.Utilities.RandomNumbers.RandomInteger(hb.Items.Length - 1, 0)
                                sd = New TorriTra.IXNOTRO.Core.UIControls.SingleCategoryDisplay
                                sd.EnableViewState = False
                                sd.UseTinyImages = True
                                sd.LoadCategory(CInt(hb.Items(cid).ItemContent))
                                phColumn.Controls.Add(sd)
                                sd = Nothing
                            End If
                        Catch ex As Exception
                        End Try

                    ' This is the product counterpart of RandomCategory: one randomly picked item,
                    ' shown with tiny images, and nothing when Items is empty.
                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.RandomProduct
                        Try
                            If hb.Items.Length > 0 Then
                                cid = TorriTra.Utilities.RandomNumbers.RandomInteger(hb.Items.Length - 1, 0)
                                spd = New TorriTra.IXNOTRO.Core.UIControls.SingleProductDisplay
                                spd.EnableViewState = False
                                spd.UseTinyImages = True
                                spd.LoadProduct(hb.Items(cid).ItemContent)
                                phColumn.Controls.Add(spd)
                                spd = Nothing
                            End If
                        Catch ex As Exception
                        End Try

                    ' The search box needs no block data and is added with its default settings.
                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.SearchBox
                        Try
                            Dim sb As New TorriTra.IXNOTRO.Core.UIControls.SearchBoxForm()
                            phColumn.Controls.Add(sb)
                            sb = Nothing
                        Catch ex As Exception
                        End Try

                    ' These two menu cases have no Try, so an exception from creating or adding
                    ' the list escapes LoadColumn and the page's Load event.
                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.VerticalCategoryMenu
                        Dim clm As New TorriTra.IXNOTRO.Core.UIControls.CategoryList
                        phColumn.Controls.Add(clm)
                        clm = Nothing

                    Case TorriTra.IXNOTRO.Core.Content.HomepageBlockType.VerticalCategoryMenu2
                        Dim clm2 As New TorriTra.IXNOTRO.Core.UIControls.CategoryList2
                        phColumn.Controls.Add(clm2)
                        clm2 = Nothing

                End Select
                phColumn.Controls.Add(New Web.UI.LiteralControl("</div>"))
                hb = Nothing
            Next
        End If

    End Sub

End Class
