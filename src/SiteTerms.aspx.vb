' Admin page that lists site terms in a data grid and lets the user add, edit and delete them in
' the Content.SiteTerms store. The grid is bound only on the first request. After that, each
' handler changes the store or the grid's edit row and then calls LoadTerms so the grid shows
' current data. Terms are identified by name, read from each row's SiteTermLabel.
Imports TorriTra.IXNOTRO.Core

Public Class configuration_SiteTerms
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents dgItems As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents NewTermField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents NewTermValueField As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ReadAccess)
        SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ModifyConfiguration)


        ' On postbacks the grid is restored from view state rather than rebound here, so its
        ' command events still find their rows.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            LoadTerms()

        End If
    End Sub

    ''' <summary>
    ''' Every change ends here, so an EditItemIndex set just before takes effect in the rendered
    ''' grid.
    ''' </summary>
    Private Sub LoadTerms()
        dgItems.DataSource = Content.SiteTerms.AllTerms
        dgItems.DataBind()
    End Sub

    ''' <summary>
    ''' The name is trimmed for both the lookup and the insert, so typing " Footer " checks for
    ''' "Footer" and warns if that term exists.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        msg.Clear()

        'Check to see if the Term already exists
        If Content.SiteTerms.GetTerm(NewTermField.Text.Trim) Is Nothing Then
            'The term doesn't exist - so let's add it.
            Content.SiteTerms.CreateNewTerm(NewTermField.Text.Trim, NewTermValueField.Text.Trim)

            'Clear our New Term Fields.
            NewTermField.Text = String.Empty
            ' The fields are cleared only after a successful add, so on a duplicate the typed text
            ' stays for correction.
            NewTermValueField.Text = String.Empty

        Else
            'Show a warning
            msg.ShowWarning("That term already exists. Please choose another term name.")
        End If

        LoadTerms()
    End Sub

    Private Sub dgItems_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.DeleteCommand
        ' Deletion uses the term name from the row's label, not the grid index.
        Dim SiteTermLabel As Label = CType(e.Item.FindControl("SiteTermLabel"), Label)
        Content.SiteTerms.DeleteTerm(SiteTermLabel.Text)

        'Rebind.
        LoadTerms()

    End Sub

    Private Sub dgItems_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.EditCommand
        ' The clicked row is rendered with its edit template once the grid is rebound.
        dgItems.EditItemIndex = e.Item.ItemIndex()
        LoadTerms()
    End Sub

    Private Sub dgItems_CancelCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.CancelCommand
        ' -1 leaves no row in edit mode and discards unsaved text.
        dgItems.EditItemIndex = -1
        LoadTerms()
    End Sub

    Private Sub dgItems_UpdateCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgItems.UpdateCommand
        Dim SiteTermLabel As Label = CType(e.Item.FindControl("SiteTermLabel"), Label)
        ' The value box is searched for only in the row's second cell.
        Dim TermValueField As TextBox = CType(CType(e.Item, System.Web.UI.WebControls.TableRow).Cells(1).FindControl("EditTermValueField"), TextBox)

        ' The update is skipped unless both controls were found, but the row still leaves edit
        ' mode below.
        If Not TermValueField Is Nothing And Not SiteTermLabel Is Nothing Then
            Content.SiteTerms.UpdateTerm(SiteTermLabel.Text, TermValueField.Text.Trim)

        End If

        dgItems.EditItemIndex = -1
        LoadTerms()
    End Sub
End Class
