' Admin page for viewing and editing order-related store settings kept in WebAppSettings, such as
' order limits and minimums, order numbering, merchant e-mail, checkout options and cart clean-up.
' Page_Load checks permissions and fills the form from the current settings on the first request
' only. btnSave_Click writes every field back, btnCancel_Click leaves without saving, and
' btnRunCartCleanup_Click starts a cart clean-up on demand. The msg control reports results and
' errors for both load and save.
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Utilities
Imports TorriTra.WebControls

Partial Class configuration_orders
    Inherits BaseAdminPage

#Region " Web Form Designer generated code "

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
    ''' Both permission checks run on every request, postbacks included, before any setting is read
    ''' or shown.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        'Security Check
        SOLNOROStore.CheckThisPage(RolePermission.ManageConfiguration)
        SOLNOROStore.CheckThisPage(RolePermission.ViewCustomers)

        ' Meta tags are set only on the first request, since later postbacks are expected to keep
        ' the values already held by the controls.
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        If (Page.IsPostBack = False) Then
            ' Numbers are shown with CStr. Any exception while reading a setting stops the fill at
            ' that point and is reported through msg instead of failing the page.
            Try
                Me.OrderLimitAmountField.Text = CStr(WebAppSettings.OrderLimitAmount)
                Me.OrderLimitQuantityField.Text = CStr(WebAppSettings.OrderLimitQuantity)
                Me.OrderMinimumAmountField.Text = CStr(WebAppSettings.OrderMinimumAmount)
                Me.OrderMinimumQuantityField.Text = CStr(WebAppSettings.OrderMinimumQuantity)
                Me.chkAllowFreeOrders.Checked = WebAppSettings.AllowFreeOrders
                Me.chkSendMail.Checked = WebAppSettings.EmailMerchantFlag
                Me.inSendMailTo.Text = WebAppSettings.EmailMerchantAddress
                Me.LastOrderNumber.Text = CStr(WebAppSettings.LastOrderNumber)
                Me.OrderNumberStepHigh.Text = CStr(WebAppSettings.OrderNumberStepHigh)
                Me.OrderNumberStepLow.Text = CStr(WebAppSettings.OrderNumberStepLow)
                Me.chkCheckoutShowSpecialInstructions.Checked = WebAppSettings.CheckoutShowSpecialInstructions
                Me.chkAllowMultipleShippingAddresses.Checked = WebAppSettings.AllowMultipleShippingAddresses
                Me.CleanUpCartDaysField.Text = CStr(WebAppSettings.CleanUpCartDays)
                Me.CleanUpCCDaysField.Text = CStr(WebAppSettings.CleanUpCCDays)
                Me.CleanUpIntervalDaysField.Text = CStr(WebAppSettings.CleanUpIntervalDays)
                Me.lblCleanUp.Text = "Clean up was last run at " & WebAppSettings.CleanUpLastRun.ToString
                Me.chkEmailDropShipperOnAuthorization.Checked = WebAppSettings.EmailDropShipperOnAuthorization
                Me.chkMergeCartItems.Checked = WebAppSettings.MergeCartItems
                Me.chkAutoEmailStatusChanges.Checked = WebAppSettings.AutoEmailStatusChanges
                ' The list is matched against CStr of the enum setting, so the list item values
                ' must use the same text form. btnSave_Click converts the selected value back with
                ' CType.
                Me.DefaultOrderManagerDateRangeField.SelectByValue(CStr(WebAppSettings.DefaultOrderManagerDateRange))

            Catch ex As Exception
                Me.msg.ShowException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Redirects without writing anything, so unsaved edits on the form are dropped.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("configuration_display.aspx")
    End Sub

    ''' <summary>
    ''' Settings are assigned one at a time in this order. If a later parse throws, the settings
    ''' assigned before it stay changed, and the error is shown and logged instead of "Changes
    ''' Saved".
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        Me.msg.Clear()
        Try
            WebAppSettings.AutoEmailStatusChanges = Me.chkAutoEmailStatusChanges.Checked
            WebAppSettings.DefaultOrderManagerDateRange = CType(Me.DefaultOrderManagerDateRangeField.SelectedValue, Orders.OrderSearchDateRange)
            WebAppSettings.AllowFreeOrders = Me.chkAllowFreeOrders.Checked
            WebAppSettings.EmailMerchantFlag = Me.chkSendMail.Checked
            WebAppSettings.EmailMerchantAddress = Me.inSendMailTo.Text
            ' CType throws on empty or non-numeric text, which sends control to the Catch block.
            WebAppSettings.LastOrderNumber = CType(Me.LastOrderNumber.Text, Integer)
            ' Keeps the stored low step no greater than the high step by swapping the two entries
            ' when they are reversed. For example, low 10 and high 3 are saved as low 3 and high
            ' 10. Equal values take the Else branch unchanged.
            If (Convert.ToInt32(Me.OrderNumberStepLow.Text) > Convert.ToInt32(Me.OrderNumberStepHigh.Text)) Then
                WebAppSettings.OrderNumberStepLow = CType(Me.OrderNumberStepHigh.Text, Integer)
                WebAppSettings.OrderNumberStepHigh = CType(Me.OrderNumberStepLow.Text, Integer)
            Else
                WebAppSettings.OrderNumberStepLow = CType(Me.OrderNumberStepLow.Text, Integer)
                WebAppSettings.OrderNumberStepHigh = CType(Me.OrderNumberStepHigh.Text, Integer)
            End If
            WebAppSettings.CheckoutShowSpecialInstructions = Me.chkCheckoutShowSpecialInstructions.Checked
            WebAppSettings.AllowMultipleShippingAddresses = Me.chkAllowMultipleShippingAddresses.Checked
            ' Decimal.Parse and Integer.Parse use the current culture's number format and throw on
            ' blank fields, so each of these fields must hold a valid number for the save to
            ' finish.
            WebAppSettings.OrderLimitAmount = Decimal.Parse(Me.OrderLimitAmountField.Text)
            WebAppSettings.OrderLimitQuantity = Integer.Parse(Me.OrderLimitQuantityField.Text)
            WebAppSettings.OrderMinimumAmount = Decimal.Parse(Me.OrderMinimumAmountField.Text)
            WebAppSettings.OrderMinimumQuantity = Integer.Parse(Me.OrderMinimumQuantityField.Text)
            WebAppSettings.CleanUpIntervalDays = Integer.Parse(Me.CleanUpIntervalDaysField.Text)
            WebAppSettings.CleanUpCartDays = Integer.Parse(Me.CleanUpCartDaysField.Text)
            WebAppSettings.CleanUpCCDays = Integer.Parse(Me.CleanUpCCDaysField.Text)
            WebAppSettings.EmailDropShipperOnAuthorization = Me.chkEmailDropShipperOnAuthorization.Checked
            WebAppSettings.MergeCartItems = Me.chkMergeCartItems.Checked

            Me.msg.ShowOK("Changes Saved")
        Catch ex As Exception
            Me.msg.ShowException(ex)
            EventLog.LogEvent(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the cart clean-up at once, separate from the interval fields and separate from saving,
    ''' then reports completion through msg.
    ''' </summary>
    Private Sub btnRunCartCleanup_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRunCartCleanup.Click
        OrderServices.OrderCleanUp.CleanUpCarts()
        Me.msg.ShowOK("Finished Running Cart Cleanup")
    End Sub
End Class
