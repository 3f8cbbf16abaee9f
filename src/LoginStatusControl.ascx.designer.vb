Option Strict On
Option Explicit On


Partial Public Class LoginStatusControl

    '''<summary>
    '''lnkStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkStatus As Global.System.Web.UI.WebControls.HyperLink
End Class
