' A user control that shows the coupon codes on the current shopping cart and lets a shopper apply
' a new one. On first load it sets the themed apply button image, shows the coupon panel only when
' some coupon discount is active now, and lists the cart's codes. The apply button uppercases the
' entry and calls ApplyCoupon. ApplyCoupon looks up the discount, checks per-customer usage and
' exclusivity, and adds the coupon. It then reruns the cart pipeline, saves the cart, refreshes
' the list and raises CouponChanged.
Partial Public Class PromotionalCode
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Raised at the end of every ApplyCoupon call, whether or not a coupon was added, and even
    ''' when there is no current cart.
    ''' </summary>
    Public Event CouponChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Web Form Designer Generated Code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The button image, panel visibility and code list are built only on the first request;
        ' postbacks do not rebuild them here.
        If (Not Page.IsPostBack) Then
            btnApply.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetThemedButton("Go.gif")
            SetCouponVisibility()
            LoadCoupons(TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentShoppingCart())
        End If
    End Sub

    ''' <summary>
    ''' Hidden by default. It is shown once any discount needs a coupon and the current time lies
    ''' within StartDate to EndDate inclusive. A discount that ended yesterday does not count, and a
    ''' null list leaves the panel hidden.
    ''' </summary>
    Private Sub SetCouponVisibility()
        pnlCoupon.Visible = False
        Dim discounts() As TorriTra.IXNOTRO.Core.Discounting.Discount
        Dim i As Integer

        discounts = TorriTra.IXNOTRO.Core.DiscountingServices.Discounts.ListDiscounts()
        If (Not discounts Is Nothing) Then
            For i = 0 To discounts.Length - 1
                If (discounts(i).RequiresCoupon) Then
                    If (discounts(i).StartDate <= Date.Now And discounts(i).EndDate >= Date.Now) Then
                        pnlCoupon.Visible = True
                        Exit For
                    End If
                End If
            Next
        End If
        discounts = Nothing
    End Sub

    ''' <summary>
    ''' Each code is followed by a line break, so codes A and B give "A&lt;br&gt;B&lt;br&gt;". A
    ''' null order or null Coupons array leaves the label empty.
    ''' </summary>
    Private Sub LoadCoupons(ByRef o As TorriTra.IXNOTRO.Core.Orders.Order)
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer

        If (Not o Is Nothing) AndAlso (Not o.Coupons Is Nothing) Then
            For i = 0 To o.Coupons.Length - 1
                sb.Append(o.Coupons(i))
                sb.Append("<br>")
            Next
        End If
        lblCouponCode.Text = sb.ToString()
        sb = Nothing
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnApply.Click
        ' Writes the uppercase form back so the textbox shows it; ApplyCoupon trims and uppercases
        ' again itself, so direct calls from other code are normalized too.
        inCouponCode.Text = inCouponCode.Text.ToUpper
        ApplyCoupon()
    End Sub

    ''' <summary>
    ''' Returns True only when AddCouponToOrder reports success; every rejection path returns False
    ''' and puts its reason in lblError.
    ''' </summary>
    Public Function ApplyCoupon() As Boolean
        Dim applied As Boolean = False
        Dim d As TorriTra.IXNOTRO.Core.Discounting.Discount
        Dim s As TorriTra.IXNOTRO.Core.Orders.Order

        lblError.Text = ""
        s = TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentShoppingCart()
        If (Not s Is Nothing) Then
            d = TorriTra.IXNOTRO.Core.DiscountingServices.Discounts.GetDiscountForCoupon(inCouponCode.Text.Trim.ToUpper())

            ' When no discount is returned, nothing is saved and no message is shown; the list is
            ' still reloaded and the event still raised.
            If (Not d Is Nothing) Then
                If (d.ID > 0) Then
                    ' A strict less-than test: with MaxUsesPerCustomer of 1, a prior count of 0
                    ' passes and a count of 1 is refused.
                    If (TorriTra.IXNOTRO.Core.DiscountingServices.Discounts.GetUseageCountForCoupon(inCouponCode.Text.Trim.ToUpper(), TorriTra.IXNOTRO.Core.SOLNOROStore.GetCurrentUser.ID) < d.MaxUsesPerCustomer) Then
                        ' An exclusive discount is added only when the cart has no coupons,
                        ' whether Coupons is null or an empty array.
                        If (d.ExclusiveOffer = True) Then
                            If (s.Coupons Is Nothing) Then
                                applied = TorriTra.IXNOTRO.Core.OrderServices.AddCouponToOrder(inCouponCode.Text.Trim().ToUpper(), s.ID)
                            ElseIf (s.Coupons.Length < 1) Then
                                applied = TorriTra.IXNOTRO.Core.OrderServices.AddCouponToOrder(inCouponCode.Text.Trim().ToUpper(), s.ID)
                            Else
                                lblError.Text = "This promotional code may not be combined with other offers."
                            End If
                        Else
                            applied = TorriTra.IXNOTRO.Core.OrderServices.AddCouponToOrder(inCouponCode.Text.Trim().ToUpper(), s.ID)
                        End If
                    Else
                        lblError.Text = "You have already used this promotional code in another order."
                    End If
                    ' Runs for any discount with a positive ID, even when the coupon was refused,
                    ' so the cart is recalculated and saved either way.
                    TorriTra.IXNOTRO.Core.Pipelines.CartPipeline.Run(s)
                    TorriTra.IXNOTRO.Core.OrderServices.SaveOrder(s)
                Else
                    lblError.Text = "That promotional code couldn't be located. Please check your promotional code and try again."
                End If
            End If
            LoadCoupons(s)
        Else
            applied = False
        End If

        RaiseEvent CouponChanged(Me, EventArgs.Empty)
        Return applied
    End Function
End Class
