' Admin page for editing one policy record's name and description. On first load it runs two
' permission checks, fills the meta tags, and loads the record named by the "id" request value. If
' the id is missing or matches no row, it sends the user back to content_privacy.aspx. Save writes
' the edited fields back under the id held in inEditID, then returns to the list page or shows an
' error.
Imports TorriTra.IXNOTRO.Core

Partial Class configuration_privacy_edit
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.StoreSettingsUpdate)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ContentManagement)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            Dim EditId As String = Request.Params("id")
            ' In VB, comparing a String to Nothing with = is also true for an empty string, so a
            ' blank id redirects as well.
            If EditId = Nothing Then
                Page.SmartNavigation = False
                Response.Redirect("content_privacy.aspx")
            Else
                Dim dt As New DataTable
                dt = ContentServices.Policies.GetByID(EditId)
                If dt.Rows.Count > 0 Then
                    ' The id is kept in inEditID so that btnSave_Click can read it on postback.
                    Me.inEditID.Text = EditId
                    Me.inName.Text = dt.Rows(0).Item("Name")
                    Me.DescriptionField.Text = dt.Rows(0).Item("description")
                Else
                    Page.SmartNavigation = False
                    Response.Redirect("content_privacy.aspx")
                End If
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("content_privacy.aspx", True)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        ' Update
        If ContentServices.Policies.Update(CType(Me.inEditID.Text, Integer), Me.inName.Text, Me.DescriptionField.Text) Then
            Response.Redirect("content_privacy.aspx", True)
        Else
            msg.ShowError("Error While Saving Section")
        End If
    End Sub

End Class
