' Admin page that lists the privacy policy sections in a grid and lets the user reorder, delete,
' edit or add them. Page_Load checks permissions, and on first load it fills the meta tags and
' calls LoadPolicies. LoadPolicies binds the grid and stores a sort order in inMaxSort. Grid
' commands call the policy service and then reload the grid. Edit and add redirect to
' content_privacy_edit.aspx with the section id, and add depends on the inMaxSort value written by
' LoadPolicies.
Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core

Public Class configuration_privacy
    Inherits BaseAdminPage
    Protected WithEvents inMaxSort As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents btnAddNewPolicy As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents dgPolicy As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag


#Region " Web Form Designer Generated Code "

    '[ This call is required by the Web Form Designer, do not use the code editor to change it. ]
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '[ CODEGEN: This method call is required by the Web Form Designer, do not modify using the code editor. ]
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.CatalogContent)
        ' Both permission checks run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.StoreSettings)

        'attempt to move meta content to master page
        If Me.Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Me.Page.IsPostBack = False Then
            LoadPolicies()
        End If

    End Sub

    Sub LoadPolicies()
        Try
            Dim t As DataTable
            t = ContentServices.Policies.GetByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.Privacy)
            If t.Rows.Count > 0 Then
                ' Treats the last row's sortorder as the current maximum, so this relies on the
                ' rows arriving in sort order. An empty result writes 0.
                Me.inMaxSort.Text = t.Rows.Item(t.Rows.Count - 1)("sortorder")
            Else
                Me.inMaxSort.Text = "0"
            End If
            dgPolicy.DataSource = t
            dgPolicy.DataBind()
        Catch ex As Exception
            ' On failure the grid keeps whatever it showed before this call.
            msg.ShowException(ex)
        End Try

    End Sub

    Sub MoveUp(ByVal ID As String)
        ContentServices.Policies.MoveUp(ID, TorriTra.IXNOTRO.Core.Content.PolicyTypes.Privacy)
        LoadPolicies()
    End Sub

    Sub MoveDown(ByVal ID As String)
        ContentServices.Policies.MoveDown(ID, TorriTra.IXNOTRO.Core.Content.PolicyTypes.Privacy)
        LoadPolicies()
    End Sub

    Sub DeleteSection(ByVal id As String)
        ' CInt throws on a non-numeric id.
        ContentServices.Policies.Delete(CInt(id))
        LoadPolicies()
    End Sub

    Sub dgPolicy_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgPolicy.DeleteCommand
        Dim id As String
        ' DataKeys, indexed by the clicked row's ItemIndex, gives that row's key.
        id = dgPolicy.DataKeys.Item(e.Item.ItemIndex)
        ContentServices.Policies.Delete(CInt(id))
        LoadPolicies()
    End Sub

    Sub dgPolicy_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgPolicy.EditCommand
        Dim id As String
        id = dgPolicy.DataKeys.Item(e.Item.ItemIndex)
        ' Passing True ends the current response after the redirect.
        Response.Redirect("content_privacy_edit.aspx?id=" & id, True)
    End Sub

    ''' <summary>
    ''' The grid's UpdateCommand is used here as move-up, and CancelCommand below as move-down, so
    ''' the grid's button command names must match these events.
    ''' </summary>
    Sub dgPolicy_Up(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgPolicy.UpdateCommand
        MoveUp(dgPolicy.DataKeys.Item(e.Item.ItemIndex))
    End Sub

    Sub dgPolicy_Down(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgPolicy.CancelCommand
        MoveDown(dgPolicy.DataKeys.Item(e.Item.ItemIndex))
    End Sub

    Private Sub btnAddNewPolicy_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddNewPolicy.Click
        msg.Clear()
        Dim newsort As Integer
        ' For example, an inMaxSort of "4" gives newsort 5, while "0" gives 1. A non-numeric value
        ' throws here, before the Try.
        If Convert.ToInt32(Me.inMaxSort.Text) > 0 Then
            newsort = Convert.ToInt32(Me.inMaxSort.Text) + 1
        Else
            newsort = 1
        End If
        Try
            Dim id As Integer
            id = ContentServices.Policies.CreateNew("New Heading", "New Content", "1", newsort.ToString)
            ' CreateNew's return value is treated as the new section id, and zero or below counts
            ' as failure.
            If id > 0 Then
                Response.Redirect("content_privacy_edit.aspx?id=" & id, True)
            Else
                msg.ShowError("Coulnd't Create New Section!")
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

End Class
