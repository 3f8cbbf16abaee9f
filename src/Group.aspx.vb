' Lists the security roles in a list box and lets the user create a role, delete the selected one,
' or open it on the role edit page. SOLNOROStore.CheckThisPage runs first on every request,
' postbacks included. The list is bound only on the first request. On postbacks the list box keeps
' its bound items, so the selected role can still be read. Creating or deleting a role calls
' LoadRoles again so the list and its count reflect the change.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.SecurityServices

Public Class Users_Group
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    Protected WithEvents DeleteGroupButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents NewGroupName As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstRoles As System.Web.UI.WebControls.ListBox
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents GroupCountLabel As System.Web.UI.WebControls.Label
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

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
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageUsers, Security.RolePermission.ManageRoles)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

        End If
        If Not Page.IsPostBack Then
            LoadRoles()
        End If
    End Sub

    ''' <summary>
    ''' Both the value and the text of each item are set to RoleName, so a selected item's ToString
    ''' gives the role name that the edit and delete handlers pass on.
    ''' </summary>
    Function LoadRoles()
        lstRoles.DataSource = SecurityServices.Roles.GetAllRoles
        lstRoles.DataValueField = "RoleName"
        lstRoles.DataTextField = "RoleName"
        lstRoles.DataBind()
        ' The count comes from the bound items, so three roles show "3 Roles Found".
        GroupCountLabel.Text = lstRoles.Items.Count & " Roles Found"
    End Function

    Private Sub ImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' The name is trimmed first, so an all-space entry is rejected here and the role is stored
        ' without surrounding spaces.
        If NewGroupName.Text.Trim.Length < 1 Then
            msg.ShowWarning("New role name is required.")
            Exit Sub
        End If
        SecurityServices.Roles.CreateRole(NewGroupName.Text.Trim)
        LoadRoles()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click
        If lstRoles.SelectedItem Is Nothing Then Exit Sub
        ' The name is URL-encoded so that spaces or ampersands survive in the query string.
        Response.Redirect("people_roles_edit.aspx?rolename=" & Server.UrlEncode(lstRoles.SelectedItem.ToString))
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        If Not lstRoles.SelectedItem Is Nothing Then
            SecurityServices.Roles.DeleteRole(lstRoles.SelectedItem.ToString)
        End If
        ' The list is rebound even when nothing was selected.
        LoadRoles()
    End Sub
End Class
