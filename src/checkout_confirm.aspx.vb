Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Last checkout step: shows the order as it stands with the chosen payment method's
''' instructions, and places it (SOLNOROStore.PlaceCurrentOrder). The shopper then sees the placed
''' order on details.aspx; a declined card charge is shown and the order stays the cart.
''' </summary>
Public Class checkout_confirm
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents OrderViewer1 As OrderViewer
    Protected WithEvents lblPaymentInstructions As Label
    Protected WithEvents btnPlaceOrder As ImageButton

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Me.RequiresSSL = True
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not SOLNOROStore.IsUserAuthenticated Then Response.Redirect("Checkout_Login.aspx", True)
        Dim cart As Orders.Order = SOLNOROStore.GetCurrentShoppingCart()
        ' An empty cart, on a first visit or a post (a placed order posted again), has nothing to place.
        If cart.ItemCount = 0 Then Response.Redirect("cart.aspx", True)
        If Page.IsPostBack Then Return
        MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
        MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
        PageTitle = "Confirm Order"
        btnPlaceOrder.ImageUrl = ImageHelper.GetThemedButton("Submit.gif")

        ' A cart without a way to pay goes back to the payment step.
        Dim i As Integer = OrderServices.FindPaymentMethodIndex(cart)
        If i < 0 AndAlso cart.GetRequestedRemainingTotal > 0 Then Response.Redirect("Checkout_Shipping.aspx", True)
        If i >= 0 Then
            Select Case cart.Payments(i).PaymentMethod
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.CreditCard : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsCreditCard
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PayPal : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsPayPal
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.PurchaseOrder : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsPurchaseOrder
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Telephone : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsTelephone
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Email : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsEmail
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Fax : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsFax
                Case TorriTra.IXNOTRO.Interfaces.PaymentMethod.Check : lblPaymentInstructions.Text = WebAppSettings.PaymentInstructionsCheck
            End Select
        End If
        OrderViewer1.LoadOrder(cart)
    End Sub

    Private Sub btnPlaceOrder_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPlaceOrder.Click
        msg.Clear()
        Dim message As String = ""
        Dim placed As Orders.Order = SOLNOROStore.PlaceCurrentOrder(message)
        If placed Is Nothing Then
            msg.ShowWarning("Your order could not be placed: " & Server.HtmlEncode(message))
            OrderViewer1.LoadOrder(SOLNOROStore.GetCurrentShoppingCart())
        Else
            ' The placed order is shown on its own page, so that a refresh posts nothing and the mini cart is empty.
            Response.Redirect("details.aspx?id=" & placed.ID, True)
        End If
    End Sub

End Class
