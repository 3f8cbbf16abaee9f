Partial Public Class content_Homepage_EditBlockItem

    '''<summary>
    '''btnOKNone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOKNone As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnCancelHtml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancelHtml As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnOKHtml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOKHtml As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''HtmlField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents HtmlField As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tblNone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblNone As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''tblHtml control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblHtml As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''btnCancelCategory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancelCategory As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnOKCategory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOKCategory As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnCancelProduct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCancelProduct As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnOKProduct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOKProduct As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''tblCategory control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblCategory As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''tblProduct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblProduct As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''lblProduct control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProduct As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ProductPicker1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ProductPicker1 As Global.ProductPicker

    '''<summary>
    '''WebPageMessage1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents WebPageMessage1 As Global.TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''msg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    Protected MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    Protected MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag

    '''<summary>
    '''lstCategory control.
    '''</summary>
    Protected lstCategory As Global.TorriTra.WebControls.SelectDropDownList
End Class
