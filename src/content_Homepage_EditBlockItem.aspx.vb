' Edits one item of a homepage block. Page_Load checks two permissions and stores the ID and
' BlockID query values in ViewState, using 0 when either is absent. LoadItem then shows the one
' panel that matches the block's type. Each OK handler reloads the item by the stored ID, writes
' the new content and saves it. Each cancel handler may delete the item. Every button ends in
' RedirectOnComplete, so ViewState must be filled on the first load, because all postback handlers
' read it.
Imports TorriTra.IXNOTRO.Core

Partial Class content_Homepage_EditBlockItem
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any parameter is
        ' read.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageContent)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageNavigation)

        If Not Page.IsPostBack Then
            'MetaTags for SEO
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            ' ViewState keeps these values for the button handlers on later postbacks, and a
            ' missing parameter is stored as 0.
            If Not Request.Params("ID") Is Nothing Then
                ViewState("ID") = Request.Params("ID")
            Else
                ViewState("ID") = 0
            End If
            If Not Request.Params("BlockID") Is Nothing Then
                ViewState("BlockID") = Request.Params("BlockID")
            Else
                ViewState("BlockID") = 0
            End If

            LoadItem()

        End If

    End Sub

    Private Sub LoadItem()

        ' All four panels are hidden first so that at most one is shown. If the block or the item
        ' is not found, or the type matches no case, the page shows none of them.
        tblNone.Visible = False
        tblHtml.Visible = False
        tblCategory.Visible = False
        tblProduct.Visible = False

        Dim block As torritra.ixnotro.core.content.HomepageBlock = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlocks.GetByID(ViewState("BlockID"))
        If Not block Is Nothing Then
            Dim i As torritra.ixnotro.core.content.HomepageBlockItem = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.GetByID(ViewState("ID"))
            If Not i Is Nothing Then
                ' Both category types store a category id in ItemContent, Html stores raw markup,
                ' and the two product types store a product value that SingleProductDisplay loads.
                ' RelatedProductsMultiple and SpecialPromotions only offer a panel with nothing to
                ' edit.
                Select Case block.BlockType
                    Case Content.HomepageBlockType.ChildCategories, Content.HomepageBlockType.Category
                        tblCategory.Visible = True
                        ' The list must be filled before SelectByValue so that the stored category
                        ' id has an entry to match.
                        LoadCategoryTree()
                        lstCategory.SelectByValue(i.ItemContent)
                    Case Content.HomepageBlockType.Html
                        tblHtml.Visible = True
                        HtmlField.Text = i.ItemContent
                    Case Content.HomepageBlockType.RelatedProductsMultiple, Content.HomepageBlockType.SpecialPromotions
                        tblNone.Visible = True
                    Case Content.HomepageBlockType.BestSellersMultiple, Content.HomepageBlockType.Product
                        tblProduct.Visible = True
                        Dim sp As New UIControls.SingleProductDisplay
                        sp.LoadProduct(i.ItemContent)
                        lblProduct.Controls.Add(sp)
                        sp = Nothing
                End Select
            End If
            i = Nothing
        End If
        block = Nothing

    End Sub

    Private Sub LoadCategoryTree()
        lstCategory.Items.Clear()
        ' Parent id 0 is used as the root, so the whole tree is listed from the top level down.
        AddChildCategories(CatalogServices.Categories.ListChildCategories(0), 0)
    End Sub

    ''' <summary>
    ''' Fills the list depth-first, adding each category directly above its own children. The prefix
    ''' gets one "..." for each level below the top. For example, depth 2 runs j through 0, 1 and 2,
    ''' skips 0, and yields "......".
    ''' </summary>
    Private Sub AddChildCategories(ByVal dtCategories As DataTable, ByVal depth As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim sPrefix As String
        For i = 0 To dtCategories.Rows.Count - 1
            'Add the child 
            sPrefix = ""
            For j = 0 To depth
                If j <> 0 Then sPrefix = sPrefix & "..."
            Next
            lstCategory.Items.Add(New ListItem(sPrefix & dtCategories.Rows(i).Item("Name"), dtCategories.Rows(i).Item("id")))
            AddChildCategories(CatalogServices.Categories.ListChildCategories(dtCategories.Rows(i).Item("id")), depth + 1)
        Next
    End Sub

    Private Sub btnOKNone_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOKNone.Click
        RedirectOnComplete()
    End Sub

    Private Sub btnOKProduct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOKProduct.Click
        Dim blockId As Integer = ViewState("BlockID")
        Dim i As torritra.ixnotro.core.content.HomepageBlockItem = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.GetByID(ViewState("ID"))
        If Not i Is Nothing Then
            Dim idx As Integer
            ' The first selected product overwrites the existing item, and each further one
            ' becomes a new item in the same block. For example, picking three products updates
            ' one item and adds two. With none picked nothing is saved, but the redirect still
            ' happens.
            For idx = 0 To ProductPicker1.SelectedProducts.Count - 1
                If idx = 0 Then
                    'first pass update original 
                    i.ItemContent = CType(ProductPicker1.SelectedProducts(idx), String)
                    TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.Update(i)
                Else
                    'create a new item in the same block
                    Dim p As New torritra.ixnotro.core.content.HomepageBlockItem
                    p.BlockID = blockId
                    p.ItemContent = CType(ProductPicker1.SelectedProducts(idx), String)
                    TorriTra.IXNOTRO.Core.ContentServices.HomepageBlocks.AddItemToBlock(p, blockId)
                End If
            Next
        End If
        i = Nothing
        RedirectOnComplete()
    End Sub

    Private Sub RedirectOnComplete()
        If Request.Params("RURL") Is Nothing Then
            ' BlockID, and RURL when present, are URL-encoded so that the block editor receives
            ' them intact.
            Response.Redirect("content_Homepage_EditBlock.aspx?ID=" & Server.UrlEncode(ViewState("BlockID")))
        Else
            Response.Redirect("content_Homepage_EditBlock.aspx?ID=" & Server.UrlEncode(ViewState("BlockID")) & "&RURL=" & Server.UrlEncode(Request.Params("RURL")))
        End If
    End Sub

    Private Sub btnCancelProduct_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelProduct.Click
        CancelClick()
    End Sub

    Private Sub CancelClick()
        ' Cancel deletes the item only when a DOC parameter is present. Otherwise the item is left
        ' as it was.
        If Not Request.Params("DOC") Is Nothing Then
            'remove item on Cancel
            TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.Delete(ViewState("ID"))
        End If
        RedirectOnComplete()
    End Sub

    Private Sub btnCancelHtml_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelHtml.Click
        CancelClick()
    End Sub

    Private Sub btnCancelCategory_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelCategory.Click
        CancelClick()
    End Sub

    Private Sub btnOKHtml_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOKHtml.Click
        Dim i As torritra.ixnotro.core.content.HomepageBlockItem = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.GetByID(ViewState("ID"))
        If Not i Is Nothing Then
            ' Surrounding whitespace is trimmed before the markup is saved.
            i.ItemContent = HtmlField.Text.Trim
            TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.Update(i)
        End If
        i = Nothing
        RedirectOnComplete()
    End Sub

    Private Sub btnOKCategory_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnOKCategory.Click
        Dim i As TorriTra.IXNOTRO.Core.Content.HomepageBlockItem = TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.GetByID(ViewState("ID"))
        If Not i Is Nothing Then
            ' The item is saved only when the list reports a selected value. The redirect follows
            ' either way.
            If Not lstCategory.SelectedValue Is Nothing Then
                i.ItemContent = lstCategory.SelectedValue
                TorriTra.IXNOTRO.Core.ContentServices.HomepageBlockItems.Update(i)
            End If
        End If
        i = Nothing
        RedirectOnComplete()
    End Sub
End Class
