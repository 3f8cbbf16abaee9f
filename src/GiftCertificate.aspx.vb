' Turns a gift certificate request into a shopping cart line item. Page_Load sets up the page on
' the first request and calls LoadGiftCertificateSettings. That method either hides the purchase
' table or prefills the amount with the configured minimum. btnAddToCart_Click parses the amount
' and checks it against the minimum and maximum. Only an amount inside that range is added to the
' current cart, after which the user is redirected to the cart page.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ImageHelper

Partial Class GiftCertificate
    Inherits BaseStorePage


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
        ' Setup runs only on the first request, so a postback keeps the amount the user typed.
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet

            PageTitle = ("Purchase Gift Certificate")

            lblTrailThisPage.Text = "Purchase Gift Certificate"

            Me.btnAddToCart.ImageUrl = ImageHelper.GetThemedButton("AddToCart.gif")

            LoadGiftCertificateSettings()
        End If
    End Sub

    Private Sub LoadGiftCertificateSettings()
        ' When gift certificates are disabled, the table holding the amount field and the button
        ' is hidden and a warning is shown instead.
        If WebAppSettings.GiftCertificatesAllowed = False Then
            Me.tblGiftCertificate.Visible = False
            msg.ShowWarning("This site does not sell online gift certificates.")
        Else
            'load settings
            AmountField.Text = WebAppSettings.GiftCertificatesMinimum
        End If
    End Sub

    Private Sub btnAddToCart_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddToCart.Click
        msg.Clear()
        Try
            Dim amount As Decimal
            ' Decimal.Parse throws on empty or non-numeric text, and the Catch below reports that
            ' through msg.
            amount = Decimal.Parse(Me.AmountField.Text)
            ' With a minimum of 10, an amount of 5 shows a warning and Exit Sub stops before the
            ' maximum check, so nothing is added.
            If amount < WebAppSettings.GiftCertificatesMinimum Then
                msg.ShowWarning("The minimum amount is " & String.Format("{0:c}", WebAppSettings.GiftCertificatesMinimum))

                Exit Sub
            End If

            If amount > WebAppSettings.GiftCertificatesMaximum Then
                msg.ShowWarning("The maximum amount is " & String.Format("{0:c}", WebAppSettings.GiftCertificatesMaximum))
            Else
                ' Every price and total field below is set to the same amount, with quantity 1, no
                ' shipping and no tax.
                Dim newItem As New Orders.OrderItem

                newItem.AdjustedSitePrice = amount
                newItem.DisplayDescription = ""
                newItem.DisplayName = "Gift Certificate"
                newItem.DropShipAddressID = 0
                newItem.DropShipMode = TorriTra.IXNOTRO.Interfaces.DropShipMode.SiteAssistedDropShip
                newItem.GiftWrap = False
                newItem.GiftWrapMessage = ""
                newItem.Height = 0
                newItem.ImageURL = ""
                newItem.LineTaxTotal = 0
                newItem.LineTotal = amount
                newItem.MinimumQty = 1
                newItem.NonShipping = True
                newItem.OriginalBasePrice = amount
                newItem.Qty = 1
                newItem.ProductID = "GIFTCERTIFICATE"
                newItem.SitePrice = amount
                newItem.TaxExempt = True


                ' The item goes into the cart whose ID belongs to the visitor's current shopping
                ' cart.
                OrderServices.AddItemToCart(newItem, SOLNOROStore.GetCurrentShoppingCart.ID)
                Response.Redirect("cart.aspx")
            End If

        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub

End Class
