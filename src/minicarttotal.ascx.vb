Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Storefront box with the cart's item count and subtotal, hidden when ShowMiniCartTotals is off.
''' </summary>
Public Class MiniCartTotal
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ID = "MiniCartTotal"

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

    Protected WithEvents lblItemCount As System.Web.UI.WebControls.Label
    Protected WithEvents lblSubTotal As System.Web.UI.WebControls.Label
    Protected minicarttotal As System.Web.UI.HtmlControls.HtmlGenericControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If WebAppSettings.ShowMiniCartTotals Then
            Me.minicarttotal.Visible = True
            If SOLNOROStore.UserHasCart Then
                ' The count is labelled with the site's term for "Products".
                Me.lblItemCount.Text = SOLNOROStore.GetCurrentShoppingCart.ItemCount & " " & Content.SiteTerms.GetTerm("Products")
                Me.lblSubTotal.Text = String.Format("{0:c}", SOLNOROStore.GetCurrentShoppingCart.SubTotal)
            Else
                ' Without a cart, zero is shown. "{0:c}" follows the current culture, so the
                ' subtotal is "$0.00" under en-US.
                Me.lblItemCount.Text = 0 & " " & Content.SiteTerms.GetTerm("Products")
                Me.lblSubTotal.Text = String.Format("{0:c}", 0)
            End If
        Else
            Me.minicarttotal.Visible = False
        End If
    End Sub

End Class
