' Admin page for editing one existing discount, chosen by the "id" request parameter. On first
' load it checks role permissions, fills the shipping-method list and copies the stored discount
' into the form. On every load it shows or hides the product and shipping rows to match the
' apply-to choice. The discount ID is kept in ViewState, and Save, LoadProducts and the product
' add and remove handlers all read it from there. Save fetches the discount again, overwrites its
' fields from the form and sets saveSucceeded, which btnSave_Click checks before redirecting back
' to the discount list.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Discounting
Imports TorriTra.IXNOTRO.Core.Security

Public Class discounts_edit
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lstApplyTo As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents AmountField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstAmountType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents StartDateField As TorriTra.WebControls.DropdownDate
    Protected WithEvents EndDateField As TorriTra.WebControls.DropdownDate
    Protected WithEvents QualifyQtyField As System.Web.UI.WebControls.TextBox
    Protected WithEvents CouponCodeField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkRequiredCoupon As System.Web.UI.WebControls.CheckBox
    Protected WithEvents QualifyTotalField As System.Web.UI.WebControls.TextBox
    Protected WithEvents MaxUsesPerCustomerField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkExclusiveOffer As System.Web.UI.WebControls.CheckBox
    Protected WithEvents inProducts As System.Web.UI.WebControls.ListBox
    Protected WithEvents btnAddProducts As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelProducts As System.Web.UI.WebControls.ImageButton
    Protected WithEvents inNOTProducts As System.Web.UI.WebControls.ListBox
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents trProducts As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lstShipMethodID As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents trShipMethod As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents ProductPicker1 As ProductPicker

    ''' <summary>
    ''' Only Save sets this, and only after a successful update. A new page instance is built for
    ''' each request, so it starts as False on every postback.
    ''' </summary>
    Private saveSucceeded As Boolean = False

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Put user code to initialize the page here


        'Check to make sure a role has been assigned this page
        SOLNOROStore.CheckThisPage(RolePermission.ProductsDiscounts)
        SOLNOROStore.CheckThisPage(RolePermission.BulkEmailMarketing)

        If (Not Page.IsPostBack) Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            'Set StartDateField and EndDateField year range for the dropdowndate control
            StartDateField.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)
            EndDateField.SetYearRange(Date.Now.AddYears(-50).Year, Date.Now.AddYears(50).Year)

            ' Request.Params looks names up without regard to case, so "id" and "ID" are the same
            ' key. If the key is missing, ViewState("ID") stays unset and LoadDiscount later exits
            ' without loading anything.
            If Request.Params("id") Is Nothing Then
                msg.ShowError("No Discount ID was found!")
            Else
                ViewState("ID") = Request.Params("ID")
            End If

            PopulateShipMethodList()
            LoadDiscount()
        End If

        DisplayAppropriateControls()
    End Sub

    Private Sub PopulateShipMethodList()
        lstShipMethodID.Items.Clear()
        ' The value 0 is the "all methods" choice, and it comes first so it is selected when no
        ' stored method matches.
        lstShipMethodID.Items.Add(New ListItem("- All Shipping Methods -", 0))
        Dim dt As DataTable = ShippingServices.GetAllShippingMethods
        If Not dt Is Nothing Then
            For i As Integer = 0 To dt.Rows.Count - 1
                lstShipMethodID.Items.Add(New ListItem(dt.Rows(i).Item("Name"), dt.Rows(i).Item("id")))
            Next
        End If
    End Sub

    Private Sub LoadDiscount()
        ' An unset ViewState entry converts to 0, and a numeric string such as "12" converts to
        ' 12. Any value of 0 or less skips loading.
        Dim id As Integer = ViewState("ID")
        If id <= 0 Then Exit Sub
        Dim obj As Discount = DiscountingServices.Discounts.GetByID(id)
        If Not obj Is Nothing Then
            'Load object data to the form....
            lstApplyTo.SelectByValue(obj.ApplyTo)
            lstAmountType.SelectByValue(obj.AmountType)
            AmountField.Text = obj.Amount

            StartDateField.SelectedDate = obj.StartDate
            EndDateField.SelectedDate = obj.EndDate

            QualifyQtyField.Text = obj.QualifyQty
            QualifyTotalField.Text = obj.QualifyTotal
            chkRequiredCoupon.Checked = obj.RequiresCoupon

            ' Coupon codes are shown trimmed and in upper case, matching the form Save writes
            ' back.
            CouponCodeField.Text = obj.CouponCode.Trim.ToUpper

            MaxUsesPerCustomerField.Text = obj.MaxUsesPerCustomer

            chkExclusiveOffer.Checked = obj.ExclusiveOffer

            ' The product list is only needed when the discount targets selected products.
            If obj.ApplyTo = DiscountType.SelectProducts Then
                LoadProducts()
            End If

            lstShipMethodID.SelectByValue(obj.ShipMethodID)

        Else
            msg.ShowError("There was an error while attemping to load the discount.")
        End If

    End Sub

    Private Sub DisplayAppropriateControls()
        ' Values 1, 2 and 3 each set both rows. Any other value leaves their visibility as it was.
        Select Case CInt(lstApplyTo.SelectedValue)
            Case 1 'Entire Order
                trProducts.Visible = False
                trShipMethod.Visible = False

            Case 2 'Selected Products
                trProducts.Visible = True
                trShipMethod.Visible = False
            Case 3 'Shipping
                trProducts.Visible = False
                trShipMethod.Visible = True
        End Select
    End Sub

    Sub Save()
        ' The text box is upper-cased first so that the form, as redisplayed after the postback,
        ' shows the same code that gets stored.
        CouponCodeField.Text = CouponCodeField.Text.ToUpper
        msg.Clear()
        ' The discount is fetched fresh on each save rather than kept between requests, so any
        ' field the form does not set keeps its stored value.
        Dim obj As Discount = DiscountingServices.Discounts.GetByID(ViewState("ID"))
        If Not obj Is Nothing Then
            Try
                ' Parse throws on empty or non-numeric text. The exception is caught below before
                ' Update runs, so nothing is stored and the error is logged and shown.
                obj.Amount = Decimal.Parse(AmountField.Text)
                obj.AmountType = CInt(lstAmountType.SelectedValue)
                obj.ApplyTo = CInt(lstApplyTo.SelectedValue)
                obj.CouponCode = CouponCodeField.Text.Trim.ToUpper
                ' These three steps make the end date inclusive. A selected date at midnight on
                ' the 10th, plus one day and minus one second, becomes 23:59:59 on the 10th.
                obj.EndDate = EndDateField.SelectedDate
                obj.EndDate = obj.EndDate.AddDays(1)
                obj.EndDate = obj.EndDate.AddSeconds(-1)
                obj.StartDate = StartDateField.SelectedDate
                obj.ExclusiveOffer = chkExclusiveOffer.Checked
                obj.MaxUsesPerCustomer = Integer.Parse(MaxUsesPerCustomerField.Text)
                obj.QualifyQty = Integer.Parse(QualifyQtyField.Text)
                obj.QualifyTotal = Decimal.Parse(QualifyTotalField.Text)
                obj.RequiresCoupon = chkRequiredCoupon.Checked
                obj.ShipMethodID = CInt(lstShipMethodID.SelectedValue)

                ' Update returns a Boolean that decides which message is shown and whether the
                ' page redirects.
                If DiscountingServices.Discounts.Update(obj) Then
                    msg.ShowOK("Changes Saved!")
                    saveSucceeded = True
                Else
                    msg.ShowWarning("The system was unable to update this discount.")
                End If
            Catch exp As Exception
                TorriTra.IXNOTRO.Core.EventLog.LogEvent(exp)
                msg.ShowException(exp)
            End Try
        Else
            msg.ShowError("There was an error while attemping to load the discount for save.")
        End If

    End Sub

    Sub LoadProducts()
        inProducts.Items.Clear()
        ' The rows returned must have "ProductName" and "id" columns for the binding below.
        inProducts.DataSource = DiscountingServices.Discounts.GetProductsForDiscount(ViewState("ID"))
        inProducts.DataTextField = ("ProductName")
        inProducts.DataValueField = "id"
        inProducts.DataBind()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' The discount is deleted only when the "doc" parameter equals 1. Either way the user is
        ' sent back to the discount list.
        If Request.Params("doc") = 1 Then
            DiscountingServices.Discounts.Delete(Request.Params("id"))
        End If
        Response.Redirect("products_discounts.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        Save()
        ' The page redirects only on success, so a warning or exception message stays on screen
        ' when the save fails.
        If saveSucceeded Then
            Response.Redirect("Products_Discounts.aspx")
        End If
    End Sub

    Private Sub lstApplyTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstApplyTo.SelectedIndexChanged
        ' The apply-to list posts back on change, and the product and shipping rows are shown or
        ' hidden again to match the new choice.
        DisplayAppropriateControls()
    End Sub

    Private Sub btnAddProducts_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddProducts.Click
        ' Each product picked is linked to this discount by its ID as a string. The list is then
        ' rebound so the new links appear.
        For i As Integer = 0 To ProductPicker1.SelectedProducts.Count - 1
            DiscountingServices.Discounts.AddProductToDiscount(CStr(ProductPicker1.SelectedProducts(i)), ViewState("ID"))
        Next
        LoadProducts()
    End Sub

    Private Sub btnDelProducts_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelProducts.Click
        ' Every highlighted entry is unlinked from the discount, and the list is then reloaded
        ' from the stored links instead of being edited in place.
        For Each inProduct As ListItem In inProducts.Items
            If inProduct.Selected Then
                DiscountingServices.Discounts.RemoveProductFromDiscount(inProduct.Value, ViewState("ID"))
            End If
        Next
        LoadProducts()
    End Sub
End Class
