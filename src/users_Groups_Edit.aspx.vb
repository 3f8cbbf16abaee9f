Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security

''' <summary>
''' Lets an administrator edit one security role: its member list and which of eight permissions it
''' grants. On the first request, Page_Load copies the RoleName request parameter into ViewState, so
''' every later postback handler works on that same role without re-reading the query. LoadMembers
''' binds the member list, and LoadPermissions resets and then ticks the eight checkboxes. The add
''' and remove buttons change membership and then rebind the list. The save button sends the
''' checkbox state back as permissions to grant and to revoke, then returns to the roles list.
''' </summary>
Public Class Users_Groups_Edit
    Inherits BaseAdminPage


#Region " Web Form Designer Generated Code "

    Protected WithEvents AddButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MemberList As System.Web.UI.WebControls.ListBox
    Protected WithEvents RemoveButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents chk1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk1000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk2000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk3000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk4000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk5000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chk6000 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSaveChanges As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents UserPicker1 As UserPicker
    Protected WithEvents chk2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnBackToList As System.Web.UI.WebControls.ImageButton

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
        ' Put user code to initialize the page here

        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.SiteManager)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.ProductManager)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If


        ' The role name is captured only on the first request. Postbacks rely on the ViewState
        ' copy, so the handlers below need that first load to have happened.
        If Not Me.Page.IsPostBack Then
            If Not Request.Params("RoleName") Is Nothing Then
                Me.ViewState("RoleName") = Request.Params("RoleName")
            End If
            LoadMembers()
            LoadPermissions()
        End If
    End Sub

    Public Sub LoadMembers()
        ' With no role name, the list is left as it is, neither cleared nor bound.
        If Not Me.ViewState("RoleName") Is Nothing Then
            ' Clearing first stops old entries from staying beside the new bound rows.
            Me.MemberList.Items.Clear()
            Me.MemberList.DataSource = SecurityServices.Roles.GetUsersInRole(CType(Me.ViewState("RoleName"), String))
            Me.MemberList.DataBind()
        End If
    End Sub

    Public Sub LoadPermissions()
        ' Every checkbox is reset before the stored permissions are applied, so a permission the
        ' role no longer holds shows as unchecked.
        ClearChecks()
        Dim perms() As RolePermission = SecurityServices.Roles.GetRolePermissions(CStr(Me.ViewState("RoleName")))
        For i As Integer = 0 To perms.Length - 1
            SetPermission(perms(i))
        Next
        perms = Nothing
    End Sub

    Private Sub ClearChecks()
        Me.chk1.Checked = False
        Me.chk2.Checked = False
        Me.chk1000.Checked = False
        Me.chk2000.Checked = False
        Me.chk3000.Checked = False
        Me.chk4000.Checked = False
        Me.chk5000.Checked = False
        Me.chk6000.Checked = False
    End Sub

    Private Sub SetPermission(ByVal perm As RolePermission)

        ' Each permission value maps to exactly one checkbox. Values not listed here leave every
        ' box unchanged.
        Select Case perm
            Case RolePermission.SiteManager
                Me.chk1.Checked = True
            Case RolePermission.UserManager
                Me.chk2.Checked = True
            Case RolePermission.FulfillmentManager
                Me.chk1000.Checked = True
            Case RolePermission.ProductManager
                Me.chk2000.Checked = True
            Case RolePermission.OrderManager
                Me.chk3000.Checked = True
            Case RolePermission.SecurityAdmin
                Me.chk4000.Checked = True
            Case RolePermission.ReportingManager
                Me.chk5000.Checked = True
            Case RolePermission.SettingsManager
                Me.chk6000.Checked = True
        End Select
    End Sub

    Private Sub btnBackToList_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBackToList.Click
        Me.Response.Redirect("people_Roles.aspx")
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles RemoveButton.Click
        Dim li As ListItem
        Dim users As New ArrayList()

        ' Each selected item adds its Value, so several selected members are removed in one call.
        For Each li In MemberList.Items
            If li.Selected Then
                users.Add(li.Value)
            End If
        Next
        ' The array is sized to the selection count. With nothing selected, Count is 0, so the
        ' bound is -1 and the array is empty.
        Dim usernames(users.Count - 1) As String
        users.CopyTo(usernames)

        SecurityServices.Roles.RemoveUsersFromRole(usernames, CStr(Me.ViewState("RoleName")))
        usernames = Nothing
        users = Nothing
        ' The list is rebound so it shows the role's membership after removal, and the removed
        ' members disappear.
        LoadMembers()
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddButton.Click
        Dim users As New ArrayList()
        ' SelectedUsers entries are converted to integer IDs and resolved to user names, because
        ' the role call takes names. For example, two picked IDs give a two-element name array.
        For i As Integer = 0 To UserPicker1.SelectedUsers.Count - 1
            users.Add(MembershipServices.GetUserByID(CInt(UserPicker1.SelectedUsers(i))).UserName)
        Next
        Dim usernames(users.Count - 1) As String
        users.CopyTo(usernames)

        SecurityServices.Roles.AddUsersToRole(usernames, CStr(Me.ViewState("RoleName")))
        usernames = Nothing
        users = Nothing

        ' Rebinding shows the new members alongside the existing ones.
        LoadMembers()
    End Sub

    Public Sub SavePermissions()

        Dim pAdd As New ArrayList()
        Dim pDel As New ArrayList()

        ' Each of the eight permissions lands in exactly one list, so pAdd and pDel always total
        ' eight. For example, with only chk1 and chk2000 checked, two permissions are granted and
        ' six are revoked.
        If chk1.Checked Then pAdd.Add(RolePermission.SiteManager) Else pDel.Add(RolePermission.SiteManager)
        If chk2.Checked Then pAdd.Add(RolePermission.UserManager) Else pDel.Add(RolePermission.UserManager)
        If chk1000.Checked Then pAdd.Add(RolePermission.FulfillmentManager) Else pDel.Add(RolePermission.FulfillmentManager)
        If chk2000.Checked Then pAdd.Add(RolePermission.ProductManager) Else pDel.Add(RolePermission.ProductManager)
        If chk3000.Checked Then pAdd.Add(RolePermission.OrderManager) Else pDel.Add(RolePermission.OrderManager)
        If chk4000.Checked Then pAdd.Add(RolePermission.SecurityAdmin) Else pDel.Add(RolePermission.SecurityAdmin)
        If chk5000.Checked Then pAdd.Add(RolePermission.ReportingManager) Else pDel.Add(RolePermission.ReportingManager)
        If chk6000.Checked Then pAdd.Add(RolePermission.SettingsManager) Else pDel.Add(RolePermission.SettingsManager)

        ' An upper bound of Count - 1 sizes each array exactly. An empty list gives a zero-length
        ' array rather than Nothing.
        Dim addgrps As RolePermission() = New RolePermission(pAdd.Count - 1) {}
        Dim delgrps As RolePermission() = New RolePermission(pDel.Count - 1) {}
        pAdd.CopyTo(addgrps)
        pDel.CopyTo(delgrps)
        ' The two lists never share a permission, so the grant call and the revoke call touch
        ' separate permissions and together match the checkboxes.
        SecurityServices.Roles.AddPermissionsToRole(addgrps, CStr(Me.ViewState("RoleName")))
        SecurityServices.Roles.RemovePermissionsFromRole(delgrps, CStr(Me.ViewState("RoleName")))
    End Sub

    Private Sub btnSaveChanges_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveChanges.Click
        ' Permissions are saved before the redirect, because Response.Redirect ends the request.
        SavePermissions()
        Response.Redirect("people_Roles.aspx")
    End Sub
End Class
