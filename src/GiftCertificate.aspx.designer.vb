Option Strict On
Option Explicit On


Partial Public Class GiftCertificate

    '''<summary>
    '''TrailHomeLink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblTrailThisPage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblTrailThisPage As System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAddToCart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAddToCart As System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''tblGiftCertificate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblGiftCertificate As System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''MetaDescriptionControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

    '''<summary>
    '''MetaKeywordsControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    '''<summary>
    '''CSSTag1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

    '''<summary>
    '''AmountField control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AmountField As System.Web.UI.WebControls.TextBox

    '''<summary>
    '''msg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
End Class
