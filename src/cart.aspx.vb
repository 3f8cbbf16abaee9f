Option Explicit On 

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Orders
Imports TorriTra.IXNOTRO.Core.ContactServices
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.MembershipServices
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.OrderServices
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.ShippingServices
Imports TorriTra.IXNOTRO.Core.UIControls
Imports System.Text

Imports TorriTra.IXNOTRO.Core.Pipelines
Imports System.Math

Partial Public Class cart
    Inherits BaseStorePage
    ''' <summary>
    ''' Renders the current shopping cart as a table built in code, one row per order item, and
    ''' handles quantity edits, gift-wrap choices, deletions, and moving on to checkout or back to
    ''' shopping. Page_Load rebuilds the table on every request so that the quantity boxes and
    ''' checkboxes exist again with IDs derived from the item ID, which UpdateCart finds through
    ''' tblItems.FindControl. The button handlers call UpdateCart first, which checks requested
    ''' quantities against product status, minimums and inventory, and then they redirect so the
    ''' next request redraws from the cart as it now stands. The query parameter FTC=1 forwards the
    ''' shopper to checkout, and QTYERR shows the quantity message.
    ''' </summary>
    Protected WithEvents lblSubTotal As System.Web.UI.WebControls.Label
    Protected WithEvents btnContinueShopping As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCheckout As System.Web.UI.WebControls.ImageButton
    Protected WithEvents EditButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents lblcart As System.Web.UI.WebControls.Label
    Protected WithEvents btnUpdateTotals As System.Web.UI.WebControls.ImageButton
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents tblItems As System.Web.UI.WebControls.Table
    Protected WithEvents lblMakeChanges As System.Web.UI.WebControls.Label
    Protected WithEvents lblGiftWrapCharge As System.Web.UI.WebControls.Label
    Protected WithEvents lblWishList As System.Web.UI.WebControls.Label
    Protected WithEvents dgWishList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    'This page displays a table having a row for each item that is currently in
    'the user's shopping cart.  Each row also contains various columns having info
    'for that cart item.  Information such as a thumbnail graphic, product name,
    'Unit price, quantity, and dollar total are displayed. A delete button is provided
    'for deleting the item from the shopping cart. The cart's subtotal is displayed
    'at the bottom with additional information such as tax, shipping, and final total
    'selected by the user when he or she "checks out". Additionally, users can edit
    'the quantity of an item in the shopping cart and update the shopping cart
    'thereater.

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private sItemClass = "Item"
    Private sAlternateItemClass = "AlternateItem"

    ''' <summary>
    ''' Themed images, meta tags and terms are set only on the first request, since the controls
    ''' keep them in view state across postbacks. The cart table is rebuilt on every request,
    ''' postbacks included, because its rows are added in code and must exist before click events
    ''' fire and before UpdateCart looks for them. The wish list is bound only on first load, and
    ''' its delete handler rebinds it.
    ''' </summary>
    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet

            btnCheckout.ImageUrl = ImageHelper.GetThemedButton("Checkout.gif")
            btnContinueShopping.ImageUrl = ImageHelper.GetThemedButton("KeepShopping.gif")
            btnUpdateTotals.ImageUrl = ImageHelper.GetThemedButton("Update.gif")
            lblMakeChanges.Text = SiteTerms.GetTerm("MakeAnyChangesAbove")
            TitleLabel.Text = SiteTerms.GetTerm("ShoppingCart")
            Me.PageTitle = SiteTerms.GetTerm("ShoppingCart")
        End If

        ' A request with FTC=1 never shows the cart, because ForwardToCheckout ends in
        ' Response.Redirect, which stops the rest of this handler.
        If Request.Params("FTC") <> Nothing Then
            If Request.Params("FTC") = "1" Then
                ForwardToCheckout()
            End If
        End If
        ' btnUpdateTotals_Click adds QTYERR=1 when UpdateCart returns False. An empty value equals
        ' Nothing in this comparison, so it is treated as absent.
        If Request.Params("QTYERR") <> Nothing Then
            ShowQtyError()
        End If
        LoadCartItems()
        If Not Page.IsPostBack Then
            LoadWishList()
        End If

    End Sub
    Private Sub ShowQtyError()
        msg.ShowInformation("You have requested more of an item than the store has available. The maximum available quantity has been added to your cart.")
    End Sub

    ''' <summary>
    ''' Clears the table, adds the header, then adds one row per item with a 1-based index used for
    ''' alternating styles, and finally sets the count, gift-wrap and subtotal labels.
    ''' </summary>
    Private Sub LoadCartItems()
        ' Clear out previous items
        tblItems.Rows.Clear()

        AddHeaderRow()

        If SOLNOROStore.UserHasCart Then
            Dim cart As Order = SOLNOROStore.GetCurrentShoppingCart

            ' The pipeline runs before any count, total or label is read, so everything displayed
            ' below reflects its result.
            CartPipeline.Run(cart)

            ' For example, an ItemCount of 3 shows "3 " plus the Products term and 1 uses the
            ' singular term. A count of 0 switches to empty-cart mode, which also hides the
            ' checkout and update buttons.
            If cart.ItemCount > 0 Then
                If cart.ItemCount = 1 Then
                    lblcart.Text = "1 " & SiteTerms.GetTerm("Product")
                Else
                    lblcart.Text = cart.ItemCount & " " & SiteTerms.GetTerm("Products")
                End If
                btnCheckout.Visible = True
            Else
                SetEmptyCartMode()
            End If

            Dim total As Integer = 0
            ' i is incremented before each call, so the first row gets index 1 and the CartItem
            ' style.
            Dim i As Integer = 0
            For Each oiItem As OrderItem In cart.Items
                i += 1
                AddItemRow(oiItem, i)
                total += oiItem.Qty
            Next
            Dim message As String = ""
            ' A failed minimum or maximum check hides checkout even when items exist, overriding
            ' the Visible = True set above. The warning shows whatever text the check left in
            ' message.
            If Not CheckOrderMinimumsAndMaximums(cart, message) Then
                msg.ShowWarning(message)
                btnCheckout.Visible = False
            End If

            If cart.GiftWrapCharge > 0 Then
                lblGiftWrapCharge.Visible = True
                lblGiftWrapCharge.Text = "Gift Wrap: " & String.Format("{0:c}", cart.GiftWrapCharge)
            Else
                lblGiftWrapCharge.Visible = False
            End If
            ' With discounts the label holds HTML: a styled discount line, a break, then the
            ' subtotal. For example, a discount of 5 and a subtotal of 45 show "Order Discounts"
            ' with 5 above "Subtotal" with 45, each in the current culture's currency format.
            If cart.OrderDiscountsTotal > 0 Then
                lblSubTotal.Text = "<span class=""DiscountText"">"
                lblSubTotal.Text &= "Order Discounts: " & String.Format("{0:c}", cart.OrderDiscountsTotal)
                lblSubTotal.Text &= "</span>"
                lblSubTotal.Text &= "<br>Subtotal: " & String.Format("{0:c}", cart.SubTotal)
            Else
                lblSubTotal.Text = "Subtotal: " & String.Format("{0:c}", cart.SubTotal)
            End If

            cart = Nothing
        Else
            SetEmptyCartMode()
        End If
    End Sub

    ''' <summary>
    ''' Used both when no cart exists and when the cart has no items, so the update and checkout
    ''' buttons are hidden in both cases.
    ''' </summary>
    Private Sub SetEmptyCartMode()
        lblcart.Text = SiteTerms.GetTerm("EmptyCart")
        btnCheckout.Visible = False
        btnUpdateTotals.Visible = False
    End Sub

    ''' <summary>
    ''' Header cells are added in the same order and under the same settings (ShowImagesInCart,
    ''' GiftWrapEnabled) as in AddItemRow, so the columns line up. A column change in one method
    ''' needs the same change in the other.
    ''' </summary>
    Private Sub AddHeaderRow()
        Dim tr As New TableRow
        Dim tcImage As New TableCell
        Dim tcProduct As New TableCell
        Dim tcGift As New TableCell
        Dim tcPrice As New TableCell
        Dim tcQty As New TableCell
        Dim tcTotal As New TableCell
        Dim tcDelete As New TableCell

        tcImage.CssClass = "Header"
        tcImage.Text = "&nbsp;"

        tcProduct.CssClass = "Header"
        tcProduct.Text = "Product"

        tcGift.CssClass = "Header"
        tcGift.Text = "Gift"

        tcPrice.CssClass = "Header"
        tcPrice.Text = "Price"

        tcQty.CssClass = "Header"
        tcQty.Text = "Qty"

        tcTotal.CssClass = "Header"
        tcTotal.Text = "Total"

        tcDelete.CssClass = "Header"
        tcDelete.Text = "&nbsp;"

        If WebAppSettings.ShowImagesInCart Then tr.Cells.Add(tcImage)
        tr.Cells.Add(tcProduct)
        If WebAppSettings.GiftWrapEnabled Then tr.Cells.Add(tcGift)
        tr.Cells.Add(tcPrice)
        tr.Cells.Add(tcQty)
        tr.Cells.Add(tcTotal)
        tr.Cells.Add(tcDelete)

        'Add the row to the HTML Table on screen
        tblItems.Rows.Add(tr)

    End Sub

    ''' <summary>
    ''' Builds one row for an item. Its controls take IDs derived from o.ID, so that UpdateCart and
    ''' the delete click can match them back to the item on postback.
    ''' </summary>
    Private Sub AddItemRow(ByVal o As OrderItem, ByVal rowindex As Integer)
        'Instantiate a TableRow object
        Dim tr As New TableRow
        Dim tcImage As New TableCell
        Dim tcProduct As New TableCell
        Dim tcGift As New TableCell
        Dim tcPrice As New TableCell
        tcPrice.HorizontalAlign = HorizontalAlign.Right
        Dim tcQty As New TableCell
        Dim tcTotal As New TableCell
        tcTotal.HorizontalAlign = HorizontalAlign.Right
        Dim tcDelete As New TableCell

        ' Odd indexes (1, 3, ...) get CartItem and even indexes get CartAlternateItem.
        If rowindex Mod 2 > 0 Then
            tcImage.CssClass = "CartItem"
            tcProduct.CssClass = "CartItem"
            tcGift.CssClass = "CartItem"
            tcPrice.CssClass = "CartItem"
            tcQty.CssClass = "CartItem"
            tcTotal.CssClass = "CartItem"
            tcDelete.CssClass = "CartItem"
        Else
            tcImage.CssClass = "CartAlternateItem"
            tcProduct.CssClass = "CartAlternateItem"
            tcGift.CssClass = "CartAlternateItem"
            tcPrice.CssClass = "CartAlternateItem"
            tcQty.CssClass = "CartAlternateItem"
            tcTotal.CssClass = "CartAlternateItem"
            tcDelete.CssClass = "CartAlternateItem"
        End If

        ' An item with no image URL gets a non-breaking space, so the cell still renders.
        If o.ImageURL.Length > 0 Then
            Dim sbHTML As New StringBuilder
            sbHTML.Append("<a href=""ProductInfo.aspx?productID=")
            sbHTML.Append(Server.UrlEncode(o.ProductID))
            sbHTML.Append("""><img src=""")
            'Set the thumbnail image
            Dim ii As ImageHelper.ImageInfo = ImageHelper.GetImageInformationBySiteURL(o.ImageURL)
            ' When the image's width and height both come back as 0, the tiny-image settings are
            ' used as its size, so the call below receives the target box itself as the source
            ' dimensions.
            If ii.Width = 0 And ii.Height = 0 Then
                ii.Width = WebAppSettings.ImagesTinyWidth
                ii.Height = WebAppSettings.ImagesTinyHeight
            End If
            ' The width and height written into the img tag come from this call, which is given
            ' the image info and the tiny width and height settings.
            Dim newSize As ImageHelper.ImageInfo = ImageHelper.GetProportionalImageDimensionsForImage(ii, _
                                                        WebAppSettings.ImagesTinyWidth, WebAppSettings.ImagesTinyHeight)
            sbHTML.Append(o.ImageURL)
            sbHTML.Append(""" border=""0"" alt=""")
            sbHTML.Append(o.DisplayName)
            sbHTML.Append(""" width=""")
            sbHTML.Append(newSize.Width)
            sbHTML.Append(""" height=""")
            sbHTML.Append(newSize.Height)
            sbHTML.Append("""></a>")
            tcImage.Text = sbHTML.ToString
        Else
            tcImage.Text = "&nbsp;"
        End If

        Dim sProduct As String

        ' The name links to the product page by URL-encoded product ID, and the display
        ' description follows directly after the link.
        sProduct = "<span class=""CartItemName""><a href=""ProductInfo.aspx?productID=" & Server.UrlEncode(o.ProductID) & """>" & o.DisplayName & "</a></span>"
        sProduct = sProduct & o.DisplayDescription
        tcProduct.Text = sProduct

        ' The checkbox exists only for items that allow gift wrap. For other items UpdateCart's
        ' FindControl returns Nothing, and their GiftWrap value is left unchanged.
        If o.GiftWrapAllowed Then
            'Gift Wrapping
            Dim ChkGiftWrap As New CheckBox
            ChkGiftWrap.ID = "chkGiftWrap" & o.ID
            ChkGiftWrap.Checked = o.GiftWrap
            tcGift.Controls.Add(ChkGiftWrap)
        Else
            tcGift.Controls.Add(New LiteralControl("&nbsp;"))
        End If

        'Price
        If o.OriginalBasePrice > o.AdjustedSitePrice Then
            ' When the original base price is higher than the adjusted price, both are shown. For
            ' example, 20.00 and 15.00 display 20.00 in the ListPrice style above 15.00.
            tcPrice.Text = "<span class=""ListPrice"">" & String.Format("{0:c}", o.OriginalBasePrice) & "</span><br>"
            tcPrice.Text &= String.Format("{0:c}", o.AdjustedSitePrice)
        Else
            tcPrice.Text = String.Format("{0:c}", o.AdjustedSitePrice)
        End If

        'Quantity (give a user the ability to edit the item quantity
        'by entering a new number in the quantity column text box
        Dim txtQty As New TextBox
        ' UpdateCart looks up exactly this ID ("EditQty" plus the item ID), so the two must stay
        ' in sync.
        txtQty.ID = "EditQty" & o.ID
        txtQty.CssClass = "FormInput"
        txtQty.Columns = 4
        txtQty.MaxLength = 4 'fields in database set to 4 numbers
        ' The text is set only on first load. On a postback the recreated box has the same ID, so
        ' the posted value is restored into it, and that is the value UpdateCart reads.
        If Not Page.IsPostBack Then
            txtQty.Text = o.Qty
        End If
        ' Items shipped separately get a read-only box, so their quantity can't be changed on this
        ' page.
        If o.ShipSeparately Then
            txtQty.ReadOnly = True
        End If
        tcQty.Controls.Add(txtQty)

        'Display line's total value.  If item's qty is updated and then the item's
        'UpdateTotals button is clicked, this line's total will reflect that change
        tcTotal.Text = String.Format("{0:c}", o.LineTotal)

        'Provide a button for removing this item from the cart.
        Dim delbtn As New ImageButton
        ' CommandArgument carries the item ID to btnDelete_Click. The handler is attached on each
        ' rebuild, which is another reason rows must be recreated on every postback for the click
        ' to fire.
        delbtn.ImageUrl = ImageHelper.GetThemedButton("Delete.gif")
        delbtn.AlternateText = "Delete"
        delbtn.CommandArgument = o.ID
        delbtn.ID = "DeleteButton" & o.ID
        AddHandler delbtn.Click, AddressOf btnDelete_Click
        tcDelete.Controls.Add(delbtn)

        ' Add the cells to the row
        If WebAppSettings.ShowImagesInCart Then tr.Cells.Add(tcImage)
        ' These cells follow the same order and conditions as AddHeaderRow.
        tr.Cells.Add(tcProduct)
        If WebAppSettings.GiftWrapEnabled Then tr.Cells.Add(tcGift)
        tr.Cells.Add(tcPrice)
        tr.Cells.Add(tcQty)
        tr.Cells.Add(tcTotal)
        tr.Cells.Add(tcDelete)

        'Add the row to the HTML Table on screen
        tblItems.Rows.Add(tr)
    End Sub

    ''' <summary>
    ''' Saves the cart and clears its shipping methods, then redirects to the checkout login page.
    ''' The URL carries the cart ID and, where known, the user ID or the remembered user cookie
    ''' value, each encoded with enc.Encode and then URL-encoded.
    ''' </summary>
    Sub ForwardToCheckout()
        'Make sure that all changes to cart are saved in the database
        Dim cart As Order = SOLNOROStore.GetCurrentShoppingCart
        ' The affiliate is set and the order saved before shipping methods are cleared. When no
        ' cart is found, the redirect still happens.
        If cart IsNot Nothing Then
            cart.AffiliateID = ContactServices.Affiliates.GetCurrentAffiliateID()
            SaveOrder(cart)
            ClearAllShippingMethodsFromOrder(cart) ' Changes in the cart means we want to reset shipping quotes
        End If
        cart = Nothing

        Dim enc As New TorriTra.Encryption.DesEncryption
        Dim url As String = ""

        url = WebAppSettings.CheckoutRoot & "Checkout_Login.aspx"
        ' The cart ID comes straight from Session("cartID") and is passed only in encoded form.
        url &= "?CID=" & Server.UrlEncode(enc.Encode(Session("cartID")))

        ' An authenticated user adds AUID. Otherwise the user cookie's value, if that cookie
        ' exists, is added as UN. With neither, only CID is sent.
        If SOLNOROStore.IsUserAuthenticated Then
            Dim u As UserAccount = SOLNOROStore.GetCurrentUser
            If u IsNot Nothing Then
                url &= "&AUID=" & Server.UrlEncode(enc.Encode(u.ID))
            End If
        Else
            Dim ucUser As HttpCookie = Request.Cookies(WebAppSettings.UserCookieName)
            If ucUser IsNot Nothing Then
                url &= "&UN=" & Server.UrlEncode(enc.Encode(ucUser.Value))
            End If
            ucUser = Nothing
        End If
        Page.SmartNavigation = False
        Response.Redirect(url)
    End Sub

    ''' <summary>
    ''' Redirects after updating, so the page rebuilds from the updated cart. Any False result,
    ''' including removed products or unparsable input, carries QTYERR=1 to the next request, where
    ''' Page_Load shows the quantity message.
    ''' </summary>
    Private Sub btnUpdateTotals_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUpdateTotals.Click
        'When the user clicks the update totals button, call the UpdateCart
        'subroutine and reload the page.
        If Not UpdateCart() Then
            Response.Redirect("cart.aspx?QTYERR=1")
        Else
            Response.Redirect("cart.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Walks every cart item and reads its quantity box and gift-wrap checkbox from the table
    ''' Page_Load rebuilt. It checks the requested quantity against product status, minimum and
    ''' inventory, and adjusts stock when strict inventory is on. It then runs CartPipeline once at
    ''' the end. It returns False if any item was reduced, removed or failed to parse, but it still
    ''' processes the remaining items.
    ''' </summary>
    Private Function UpdateCart() As Boolean
        Dim noErrors As Boolean = True
        Dim cart As Order = SOLNOROStore.GetCurrentShoppingCart
        Dim chk As CheckBox
        Dim s As String
        Dim txtQty As TextBox
        Dim i As Integer
        Dim updatedQty As Integer
        For i = 0 To cart.Items.Length - 1

            Dim o As OrderItem = cart.Items(i)

            ' This is the count in our cart
            Dim lineItemCount As Integer = o.Qty

            ' When no box is found, quantity handling is skipped, but the gift-wrap checkbox is
            ' still checked below.
            txtQty = tblItems.FindControl("EditQty" & o.ID)
            If txtQty IsNot Nothing Then
                Try
                    s = txtQty.Text
                    ' Non-numeric text throws here. The Catch marks the update as failed and
                    ' leaves this item's quantity unchanged.
                    Dim intQty As Integer = Int32.Parse(s)
                    Dim RemoveCancelledItem As Boolean = False
                    Dim product As Catalog.Product = CatalogServices.Products.GetProductHeavy(o.ProductID, False)
                    If product IsNot Nothing Then
                        ' A product that comes back with a different ID, or does not come back at
                        ' all, counts as cancelled. The gift certificate product ID is exempt from
                        ' that removal, but an inactive status still zeroes it.
                        If product.ID <> o.ProductID Then
                            RemoveCancelledItem = True
                        End If
                        If product.Status = Catalog.ProductStatus.Inactive Then
                            txtQty.Text = 0
                            intQty = 0
                            msg.ShowWarning("Some of the products you requested are no longer available and have been removed from your cart.")
                            noErrors = False
                        End If
                    Else
                        RemoveCancelledItem = True
                    End If
                    If o.ProductID = "GIFTCERTIFICATE" Then
                        RemoveCancelledItem = False
                    End If

                    If RemoveCancelledItem = True Then
                        txtQty.Text = 0
                        intQty = 0
                        msg.ShowWarning("Some of the products you requested are no longer available and have been removed from your cart.")
                        noErrors = False
                    End If

                    ' Zero, whether entered or forced above, deletes the item and skips the rest
                    ' of the Try. The second argument to Delete is True unless
                    ' DisableStrictInventory is set.
                    If intQty = 0 Then
                        If WebAppSettings.DisableStrictInventory = False Then
                            OrderItems.Delete(o.ID, True)
                        Else
                            OrderItems.Delete(o.ID, False)
                        End If
                        Exit Try
                    End If
                    ' Check that the quanity entered meets the products minimum. 
                    If intQty < o.MinimumQty Then intQty = o.MinimumQty

                    ' A negative entry is raised to MinimumQty, so -3 with a minimum of 1 becomes
                    ' 1. If the minimum is 0 or less, intQty stays non-positive, this block is
                    ' skipped, and the item keeps its quantity.
                    If intQty > 0 Then
                        updatedQty = 0
                        ' updatedQty becomes the most this line may hold. It starts at 0, so a
                        ' keyed item whose key isn't found in InventoryKeys is capped at 0.
                        If WebAppSettings.DisableInventory = False Then
                            Dim allowZeroInventoryCheckout As Boolean = False
                            If product IsNot Nothing Then
                                ' Products that allow out-of-stock purchases or substitution, and
                                ' lines whose product didn't load, skip the cap and take the
                                ' requested quantity.
                                If product.InventoryNotAvailableStatus <> ProductInventoryStatus.AllowOutofStockPurchases And product.InventoryNotAvailableStatus <> ProductInventoryStatus.Substitute Then
                                    If o.InventoryKey <> "0" Then
                                        If product.InventoryKeys IsNot Nothing Then
                                            ' Make sure we can order this many of the key... adjust if needed
                                            For ik As Integer = 0 To product.InventoryKeys.Length - 1
                                                ' The matching key's Qty becomes the cap. With
                                                ' several matches, the last one wins.
                                                If product.InventoryKeys(ik).InventoryKey = o.InventoryKey Then
                                                    updatedQty = product.InventoryKeys(ik).Qty
                                                End If
                                            Next
                                        End If
                                    Else
                                        Dim ignoreCartCount As Integer = 0
                                        If Not WebAppSettings.DisableStrictInventory Then
                                            ' If strict inventory, than the amount in the basket is included in the available count.  Since we adjust... we must ignore this.
                                            ignoreCartCount = lineItemCount
                                        End If

                                        ' Example with strict inventory: 5 available, 3 in the
                                        ' cart, a low-stock notice of 2, and a request for 8.
                                        ' Since 5+3-2 = 6 is less than 8, updatedQty = 5-2 = 3.
                                        ' The strict step below adds the 3 already held, giving 6.
                                        ' Without strict inventory, the cap stays at 3.
                                        If (product.InventoryAvailableQty + ignoreCartCount - product.InventoryLowStockNotice) < intQty Then
                                            updatedQty = product.InventoryAvailableQty - product.InventoryLowStockNotice
                                        Else
                                            updatedQty = intQty
                                        End If
                                    End If
                                Else
                                    allowZeroInventoryCheckout = True
                                    updatedQty = intQty
                                End If
                            Else
                                allowZeroInventoryCheckout = True
                                updatedQty = intQty
                            End If

                            ' Last... constrain quanity to less than what we have in the cart
                            If allowZeroInventoryCheckout = False Then
                                If WebAppSettings.DisableStrictInventory Then
                                Else
                                    ' Under strict inventory the available count excludes units
                                    ' this line already holds, so a raise adds them back. A
                                    ' decrease or an unchanged quantity takes the request, so
                                    ' holding 4 and asking for 2 gives 2.
                                    If lineItemCount < intQty Then
                                        updatedQty = lineItemCount + updatedQty ' Constrain the quantity to any available to the cart count
                                    Else
                                        updatedQty = intQty
                                    End If
                                End If
                            End If
                        Else
                            updatedQty = intQty
                        End If

                        ' A shortfall keeps the capped quantity, shows the message on this
                        ' request, and marks failure. Either way, LineTotal is recomputed as
                        ' quantity times SitePrice, so 6 at 2.50 gives 15.00.
                        If updatedQty < intQty Then
                            ' Warn user of insuffient quantity
                            o.Qty = updatedQty
                            txtQty.Text = o.Qty
                            Me.ShowQtyError()
                            o.LineTotal = updatedQty * o.SitePrice
                            noErrors = False
                        Else
                            o.Qty = intQty
                            o.LineTotal = intQty * o.SitePrice
                        End If


                        ' When strict inventory and inventory tracking are both on, the old
                        ' quantity minus the new one is passed. Going from 3 to 6 passes -3, and
                        ' going from 6 to 2 passes 4. Keyed items adjust their key instead of the
                        ' product.
                        If WebAppSettings.DisableStrictInventory = False AndAlso WebAppSettings.DisableInventory = False Then
                            If o.Qty <> lineItemCount Then
                                If o.InventoryKey <> "0" Then
                                    ProductInventory.AdjustProductKeyInventory(o.ProductID, o.InventoryKey, lineItemCount - o.Qty)
                                Else
                                    ProductInventory.AdjustProductInventory(o.ProductID, lineItemCount - o.Qty)
                                End If
                            End If
                        End If
                        product = Nothing
                    End If
                Catch ex As Exception
                    noErrors = False
                End Try
            End If

            ' The checkbox is read for every item that has one, even an item deleted above. The
            ' single CartPipeline run after the loop follows all these changes.
            chk = tblItems.FindControl("chkGiftWrap" & o.ID)
            If chk IsNot Nothing Then
                Try
                    'Need to ensure that prices are calculated correctly.
                    o.GiftWrap = chk.Checked
                Catch ex As Exception
                End Try
            End If
            o = Nothing
        Next
        CartPipeline.Run(cart)
        Return noErrors
    End Function

    ''' <summary>
    ''' Runs UpdateCart first so that edits on other lines are kept, since the redirect discards
    ''' posted values. It then deletes the item whose ID is in CommandArgument. UpdateCart's result
    ''' is ignored, an unparsable ID is swallowed, and the redirect happens regardless.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        'Update the cart to save changes, then remove item from cart.
        UpdateCart()

        Try
            Dim itemId As Integer = CInt(CType(sender, ImageButton).CommandArgument)
            If WebAppSettings.DisableStrictInventory = False Then
                OrderItems.Delete(itemId, True)
            Else
                OrderItems.Delete(itemId, False)
            End If
        Catch ex As Exception
        End Try

        ' CleanUnusedPackages runs on the cart as fetched after the deletion.
        SOLNOROStore.GetCurrentShoppingCart.CleanUnusedPackages()
        Response.Redirect("cart.aspx")
    End Sub

    ''' <summary>
    ''' Checkout proceeds only when UpdateCart reports no problem. Otherwise the shopper stays on
    ''' this postback, which shows any warnings UpdateCart raised and any quantities it changed.
    ''' </summary>
    Private Sub btnCheckout_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCheckout.Click
        'When the users clicks the checkout button, update any changes to the
        'cart contents (e.g. item quantity changes) and then send the User to
        'the checkout.
        If UpdateCart() Then
            ForwardToCheckout()
        End If
    End Sub
    ''' <summary>
    ''' UpdateCart's result is ignored here. The redirect goes to the last category in the session,
    ''' or to the site root if there is none.
    ''' </summary>
    Private Sub KeepShopping()
        'When the user clicks the keep shopping button, update any changes to the
        'cart contents (e.g. item quantity changes) and then send the User to
        'the last category accessed (if known) or to the home page.
        UpdateCart()
        If Not Session("LastCategoryID") Is Nothing Then
            Response.Redirect("category.aspx?categoryid=" & Session("LastCategoryID"))
        Else
            Response.Redirect(WebAppSettings.SiteStandardRoot)
        End If
    End Sub

    Private Sub btnContinueShopping_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnContinueShopping.Click
        KeepShopping()
    End Sub

#Region " Wish List "

    ''' <summary>
    ''' Both controls are hidden first, so they stay hidden when the setting is off, the user is
    ''' anonymous, or the list is empty. The user ID is kept in view state for later deletes.
    ''' </summary>
    Private Sub LoadWishList()
        lblWishList.Visible = False
        dgWishList.Visible = False
        If WebAppSettings.WishListShowOnCart AndAlso SOLNOROStore.IsUserAuthenticated Then
            ViewState("UserID") = SOLNOROStore.GetCurrentUser.ID
            Dim dt As DataTable

            dt = GetWishListForUser(SOLNOROStore.GetCurrentUser)

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                lblWishList.Visible = True
                lblWishList.Text = SiteTerms.GetTerm("WishList")
                dgWishList.Visible = True
                dgWishList.DataSource = dt
                dgWishList.DataBind()
            End If

        End If
    End Sub

    Private Sub btnContinueShopping2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        KeepShopping()
    End Sub

    ''' <summary>
    ''' DataKeys holds each row's product ID. Removal uses the user ID stored in view state when the
    ''' list loaded, and the rebind then refreshes the grid.
    ''' </summary>
    Public Sub dgItems_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgWishList.DeleteCommand
        Dim prodId As String
        prodId = dgWishList.DataKeys(e.Item.ItemIndex)

        WishListRemove(ViewState("UserID"), prodId)

        LoadWishList()
    End Sub

    ''' <summary>
    ''' Only data rows (Item and AlternatingItem) are touched, not headers or footers. Each gets a
    ''' themed delete button and a product display control, loaded with the row's product ID,
    ''' appended to the first cell.
    ''' </summary>
    Public Sub dgItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgWishList.ItemDataBound

        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim DeleteButton As ImageButton
            DeleteButton = e.Item.FindControl("DeleteButton")
            If DeleteButton IsNot Nothing Then
                DeleteButton.ImageUrl = ImageHelper.GetThemedButton("Delete.gif")
            End If

            Dim prodId As String
            prodId = dgWishList.DataKeys(e.Item.ItemIndex)

            Dim ctl As New DetailProductDisplay
            ctl.LoadProduct(prodId)
            e.Item.Cells(0).Controls.Add(ctl)

        End If

    End Sub

#End Region

End Class
