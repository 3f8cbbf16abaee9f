Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' My Account: the signed-in shopper's placed orders, newest first, each opening its details. A
''' visitor who is not signed in is sent to sign in, which lands here.
''' </summary>
Public Class myaccount_Orders
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents TitleLabel As Label
    Protected WithEvents dgOrders As DataGrid

    ''' <summary>
    ''' Signed-out visitors are redirected before anything else runs, posts included. The orders are
    ''' read only on the first request, for the current user's ID.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not SOLNOROStore.IsUserAuthenticated Then Response.Redirect("login.aspx", True)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
            ' The same site term titles both the browser page and the heading label.
            PageTitle = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("MyAccount")
            TitleLabel.Text = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("MyAccount")
            dgOrders.DataSource = OrderServices.OrderHistory.GetOrdersForUser(SOLNOROStore.GetCurrentUser.ID)
            dgOrders.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Header, footer and other rows are skipped because only item rows carry a DataRowView. The
    ''' fourth cell (index 3) gets one friendly text built from the row's StatusCode, PaymentStatus
    ''' and ShippingStatus, so the grid's fourth column must be the status column.
    ''' </summary>
    Private Sub dgOrders_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgOrders.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim r As DataRowView = CType(e.Item.DataItem, DataRowView)
            e.Item.Cells(3).Text = OrderServices.TranslateOrderCodesToFriendlyName(CType(r("StatusCode"), Orders.OrderStatusCode), _
                CType(r("PaymentStatus"), Orders.OrderPaymentStatus), CType(r("ShippingStatus"), Orders.OrderShippingStatus))
        End If
    End Sub

End Class
