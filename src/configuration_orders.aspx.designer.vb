Partial Public Class configuration_orders

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    '''<summary>
    '''btnCancel control.
    '''</summary>
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''chkSendMail control.
    '''</summary>
    Protected WithEvents chkSendMail As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''inSendMailTo control.
    '''</summary>
    Protected WithEvents inSendMailTo As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LastOrderNumber control.
    '''</summary>
    Protected WithEvents LastOrderNumber As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator1 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''OrderNumberStepLow control.
    '''</summary>
    Protected WithEvents OrderNumberStepLow As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator2 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''OrderNumberStepHigh control.
    '''</summary>
    Protected WithEvents OrderNumberStepHigh As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RequiredFieldValidator3 control.
    '''</summary>
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''chkCheckoutShowSpecialInstructions control.
    '''</summary>
    Protected WithEvents chkCheckoutShowSpecialInstructions As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkAllowFreeOrders control.
    '''</summary>
    Protected WithEvents chkAllowFreeOrders As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''OrderMinimumQuantityField control.
    '''</summary>
    Protected WithEvents OrderMinimumQuantityField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator4 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator4 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''OrderLimitQuantityField control.
    '''</summary>
    Protected WithEvents OrderLimitQuantityField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator5 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator5 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''OrderMinimumAmountField control.
    '''</summary>
    Protected WithEvents OrderMinimumAmountField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator6 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator6 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''OrderLimitAmountField control.
    '''</summary>
    Protected WithEvents OrderLimitAmountField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator7 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator7 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''msg control.
    '''</summary>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''CleanUpIntervalDaysField control.
    '''</summary>
    Protected WithEvents CleanUpIntervalDaysField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator8 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator8 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CleanUpCartDaysField control.
    '''</summary>
    Protected WithEvents CleanUpCartDaysField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator9 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator9 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''CleanUpCCDaysField control.
    '''</summary>
    Protected WithEvents CleanUpCCDaysField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Requiredfieldvalidator10 control.
    '''</summary>
    Protected WithEvents Requiredfieldvalidator10 As System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblCleanUp control.
    '''</summary>
    Protected WithEvents lblCleanUp As System.Web.UI.WebControls.Label

    '''<summary>
    '''chkAllowMultipleShippingAddresses control.
    '''</summary>
    Protected WithEvents chkAllowMultipleShippingAddresses As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkEmailDropShipperOnAuthorization control.
    '''</summary>
    Protected WithEvents chkEmailDropShipperOnAuthorization As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkMergeCartItems control.
    '''</summary>
    Protected WithEvents chkMergeCartItems As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkAutoEmailStatusChanges control.
    '''</summary>
    Protected WithEvents chkAutoEmailStatusChanges As System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''DefaultOrderManagerDateRangeField control.
    '''</summary>
    Protected WithEvents DefaultOrderManagerDateRangeField As TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''btnRunCartCleanup control.
    '''</summary>
    Protected WithEvents btnRunCartCleanup As System.Web.UI.WebControls.ImageButton
End Class
