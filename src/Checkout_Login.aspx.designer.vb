Option Strict On
Option Explicit On

Imports TorriTra.IXNOTRO.Core

Partial Public Class Checkout_Login

    '''<summary>
    '''LoginControl1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LoginControl1 As LoginControl

    '''<summary>
    '''CSSTag1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

    '''<summary>
    '''NewUserControl1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents NewUserControl1 As NewUserControl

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
End Class
