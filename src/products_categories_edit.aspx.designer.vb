Partial Public Class products_categories_edit

    '''<summary>
    '''NameField control.
    '''</summary>
    Protected WithEvents NameField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CancelButton control.
    '''</summary>
    Protected WithEvents CancelButton As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''SaveButton control.
    '''</summary>
    Protected WithEvents SaveButton As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ValidationSummary1 control.
    '''</summary>
    Protected WithEvents ValidationSummary1 As Global.System.Web.UI.WebControls.ValidationSummary

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsField control.
    '''</summary>
    Protected WithEvents MetaKeywordsField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MetaDescriptionField control.
    '''</summary>
    Protected WithEvents MetaDescriptionField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MetaTitleField control.
    '''</summary>
    Protected WithEvents MetaTitleField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ImageField control.
    '''</summary>
    Protected WithEvents ImageField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rbSourcePrice control.
    '''</summary>
    Protected WithEvents rbSourcePrice As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbSourceManual control.
    '''</summary>
    Protected WithEvents rbSourceManual As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbSourceManufacturer control.
    '''</summary>
    Protected WithEvents rbSourceManufacturer As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbSourceVendor control.
    '''</summary>
    Protected WithEvents rbSourceVendor As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rbSourceType control.
    '''</summary>
    Protected WithEvents rbSourceType As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''btnSelectProducts control.
    '''</summary>
    Protected WithEvents btnSelectProducts As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''PriceLowField control.
    '''</summary>
    Protected WithEvents PriceLowField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PriceHighField control.
    '''</summary>
    Protected WithEvents PriceHighField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rbDisplayGrid control.
    '''</summary>
    Protected WithEvents rbDisplayGrid As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''ColumnsField control.
    '''</summary>
    Protected WithEvents ColumnsField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ColumnsValidator control.
    '''</summary>
    Protected WithEvents ColumnsValidator As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''RowsField control.
    '''</summary>
    Protected WithEvents RowsField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RangeValidator1 control.
    '''</summary>
    Protected WithEvents RangeValidator1 As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''rbDisplayList control.
    '''</summary>
    Protected WithEvents rbDisplayList As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''DetailListSizeField control.
    '''</summary>
    Protected WithEvents DetailListSizeField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ListSizeField control.
    '''</summary>
    Protected WithEvents ListSizeField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rbDisplayDetailList control.
    '''</summary>
    Protected WithEvents rbDisplayDetailList As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lstManufacturer control.
    '''</summary>
    Protected WithEvents lstManufacturer As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''lstVendor control.
    '''</summary>
    Protected WithEvents lstVendor As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''lstType control.
    '''</summary>
    Protected WithEvents lstType As Global.TorriTra.WebControls.SelectDropDownList

    '''<summary>
    '''chkShowTitle control.
    '''</summary>
    Protected WithEvents chkShowTitle As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnSelectBackground control.
    '''</summary>
    Protected WithEvents btnSelectBackground As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''rbSourceLatest control.
    '''</summary>
    Protected WithEvents rbSourceLatest As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''LatestProductCountField control.
    '''</summary>
    Protected WithEvents LatestProductCountField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkShowDescription control.
    '''</summary>
    Protected WithEvents chkShowDescription As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''BannerImageField control.
    '''</summary>
    Protected WithEvents BannerImageField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSelectBanner control.
    '''</summary>
    Protected WithEvents btnSelectBanner As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''MenuOffImageURLField control.
    '''</summary>
    Protected WithEvents MenuOffImageURLField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MenuOnImageURLField control.
    '''</summary>
    Protected WithEvents MenuOnImageURLField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CustomPageURLField control.
    '''</summary>
    Protected WithEvents CustomPageURLField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkCustomPageOn control.
    '''</summary>
    Protected WithEvents chkCustomPageOn As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkCustomPageNewWindow control.
    '''</summary>
    Protected WithEvents chkCustomPageNewWindow As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnSelectMenuOff control.
    '''</summary>
    Protected WithEvents btnSelectMenuOff As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnSelectMenuOn control.
    '''</summary>
    Protected WithEvents btnSelectMenuOn As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''msg control.
    '''</summary>
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''chkShowInTopMenu control.
    '''</summary>
    Protected WithEvents chkShowInTopMenu As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkHidden control.
    '''</summary>
    Protected WithEvents chkHidden As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''DescriptionField control.
    '''</summary>
    Protected WithEvents DescriptionField As Global.System.Web.UI.WebControls.TextBox
End Class
