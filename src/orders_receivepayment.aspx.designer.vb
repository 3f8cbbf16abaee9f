Partial Public Class orders_receivepayment

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''msg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''lblOrderNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOrderNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''trWarning control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trWarning As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''ImageButton1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ImageButton1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''pnlCreditCard control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlCreditCard As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnlCheck control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlCheck As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''CreditCardActionList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CreditCardActionList As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''AmountField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AmountField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblPaymentStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPaymentStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblPaymentHistory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPaymentHistory As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dlPayments control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dlPayments As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''CheckNumberField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CheckNumberField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''OtherPaymentTypeField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents OtherPaymentTypeField As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''pnlOther control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlOther As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''btnSubmit2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSubmit2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''CCExpMonthField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCExpMonthField As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''CCExpYearField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCExpYearField As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''CCCardTypeField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCCardTypeField As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''CCCardNumberField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCCardNumberField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCHolderField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCHolderField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCCodeField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCCodeField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCOriginalTransactionField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCOriginalTransactionField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCEmailField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCEmailField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCOrderNumberField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCOrderNumberField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCReferenceNumberField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCReferenceNumberField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipCompanyField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipCompanyField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipFirstNameField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipFirstNameField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipAddress1Field control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipAddress1Field As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipAddress2Field control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipAddress2Field As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipCityField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipCityField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipStateField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipStateField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipCountryField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipCountryField As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''CCShipPhoneField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipPhoneField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipPostalCodeField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipPostalCodeField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillCompanyField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillCompanyField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillFirstNameField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillFirstNameField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillAddress1Field control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillAddress1Field As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillAddress2Field control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillAddress2Field As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillCityField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillCityField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillStateField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillStateField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillPostalCodeField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillPostalCodeField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillCountryField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillCountryField As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''CCBillPhoneField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillPhoneField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillMiddleInitialField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillMiddleInitialField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCBillLastNameField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCBillLastNameField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipMiddleInitialField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipMiddleInitialField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCShipLastNameField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CCShipLastNameField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''StatusField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StatusField As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''PackageList control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PackageList As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''NonPackageItems control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NonPackageItems As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''dgNotes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgNotes As Global.System.Web.UI.WebControls.DataGrid
End Class
