' Shows the signed-in user's wish list. The first load sets the meta tags, stylesheet and titles,
' stores the user's ID in view state and binds the grid from
' MembershipServices.GetWishListForUser. As each data row binds, it gets a themed delete image and
' a SingleProductDisplay loaded with that row's key, placed in the first cell. A delete removes
' the clicked row's key for the stored user ID, then rebinds the grid.
#Region " Imports "
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core
Imports System.Drawing
Imports TorriTra.IXNOTRO.Core.UI
Imports Content = TorriTra.IXNOTRO.Core.Content
#End Region


Partial Public Class myaccount_WishList
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents dgItems As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents MyAccountLink As System.Web.UI.WebControls.HyperLink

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
        If Not Page.IsPostBack Then
            ' put user code to initialize the page here
            'populate data set
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
            ' provide page title
            Me.PageTitle = Content.SiteTerms.GetTerm("WishList")
            Me.TitleLabel.Text = Content.SiteTerms.GetTerm("WishList")
            Me.MyAccountLink.Text = Content.SiteTerms.GetTerm("MyAccount")
            ' Kept here because the delete handler runs on a postback, when this block is skipped.
            ViewState("UserID") = SOLNOROStore.GetCurrentUser.ID
            BindItems()
        End If
    End Sub

    ''' <summary>
    ''' Called on the first load and after each delete; ItemDataBound fires once per row during
    ''' DataBind.
    ''' </summary>
    Sub BindItems()
        ' set datasource
        Me.dgItems.DataSource = MembershipServices.GetWishListForUser(SOLNOROStore.GetCurrentUser)
        dgItems.DataBind()
    End Sub

    Sub dgItems_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgItems.DeleteCommand
        ' DataKeys is indexed by row position, so this is the key of the row whose delete was
        ' clicked.
        Dim strKey As String = dgItems.DataKeys(e.Item.ItemIndex)
        MembershipServices.WishListRemove(ViewState("UserID"), strKey)
        ' Rebinding drops the removed item and keeps row indexes aligned with DataKeys for the
        ' next delete.
        BindItems()
    End Sub

    Public Sub dgItems_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgItems.ItemDataBound
        Dim ctl As UIControls.SingleProductDisplay

        ' Header, footer and other non-data rows have no data key and are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim btnCtl As ImageButton
            btnCtl = CType(e.Item.FindControl("DeleteButton"), ImageButton)
            ' The lookup tolerates a row template without a DeleteButton.
            If Not btnCtl Is Nothing Then
                btnCtl.ImageUrl = ImageHelper.GetThemedButton("Delete.gif")
            End If
            Dim strKey As String = dgItems.DataKeys(e.Item.ItemIndex)


            ' add product displays
            ctl = New UIControls.SingleProductDisplay()
            ctl.LoadProduct(strKey)
            ' The display is appended after whatever the template already placed in the first
            ' cell.
            CType(e.Item.Cells(0), System.Web.UI.WebControls.TableCell).Controls.Add(ctl)
        End If
    End Sub
End Class
