Partial Public Class products_amazon

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''lblKeyword control.
    '''</summary>
    Protected WithEvents lblKeyword As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''msg control.
    '''</summary>
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''btnSearch control.
    '''</summary>
    Protected WithEvents btnSearch As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''dgResults control.
    '''</summary>
    Protected WithEvents dgResults As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblResults control.
    '''</summary>
    Protected WithEvents lblResults As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''KeywordField control.
    '''</summary>
    Protected WithEvents KeywordField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblProductLine control.
    '''</summary>
    Protected WithEvents lblProductLine As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnNext control.
    '''</summary>
    Protected WithEvents btnNext As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lstProductLine control.
    '''</summary>
    Protected WithEvents lstProductLine As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnLast control.
    '''</summary>
    Protected WithEvents btnLast As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lstSearchType control.
    '''</summary>
    Protected WithEvents lstSearchType As Global.System.Web.UI.WebControls.DropDownList
End Class
