Option Strict On
Option Explicit On


Partial Public Class Users_Vendors

    '''<summary>
    '''lnkA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkA As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkB As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkC control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkC As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkD As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkE As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkF As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkG As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkH As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkI control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkI As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkJ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkJ As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkK As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkL As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkM control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkM As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkN control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkN As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkO As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkP As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkQ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkQ As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkR As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkS As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkT As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkU control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkU As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkV control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkV As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkW control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkW As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkX control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkX As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkY control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkY As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkZ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkZ As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnkAll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkAll As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lblUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblUsers As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''AddUserButton control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AddUserButton As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''dgUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgUsers As Global.System.Web.UI.WebControls.DataGrid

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
    '''lnkNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkNumber As Global.System.Web.UI.WebControls.HyperLink
End Class
