Partial Public Class AdminPeopleMenu

    '''<summary>
    '''litPlugins control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litPlugins As Global.System.Web.UI.WebControls.Literal
End Class
