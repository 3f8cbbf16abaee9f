' User administration page: a UserPicker lists accounts, and image buttons act on the users picked
' in it. Page_Load checks permissions, fills meta tags on the first request, and copies the
' StartCharacter and EndCharacter request parameters into view state. The add button redirects to
' the create page, the edit button redirects to the edit page for a selected user, and the
' confirmed delete button removes each selected user and then asks the picker to load its last
' search again. The edit and delete handlers both warn and stop when nothing is selected.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.Utilities
Imports TorriTra.IXNOTRO.Core

Public Class Users
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents AddUserButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ConfirmedImageButton1 As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents UserPicker1 As UserPicker
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Private Declarations "
    Dim tempUser As Membership.UserAccount


#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The page needs both the system-settings view and user view permissions, checked on every
        ' request.
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanViewSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanViewUsers)

        If Me.Page.IsPostBack = False Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        tempUser = New Membership.UserAccount

        'Get temporary status
        If Not Request.Params("StartCharacter") Is Nothing Then
            ' Each value is stored only when its parameter is present, so a postback without it
            ' keeps the value saved earlier in view state.
            ViewState("StartCharacter") = Request.Params("StartCharacter")
        End If
        If Not Request.Params("EndCharacter") Is Nothing Then
            ViewState("EndCharacter") = Request.Params("EndCharacter")
        End If

    End Sub

    Private Sub AddUserButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddUserButton.Click
        ' Passing True ends the current response right after the redirect.
        Response.Redirect("people_Users_Create.aspx", True)
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click
        msg.Clear()

        ' Clearing msg first means only this click's warning shows.
        If Me.UserPicker1.SelectedUsers.Count < 1 Then
            msg.ShowWarning("Please select a user from the list first.")
        Else
            For i As Integer = 0 To Me.UserPicker1.SelectedUsers.Count - 1
                ' Redirect ends the response, so only the first selected user's edit page is
                ' opened even when several are selected.
                Response.Redirect("people_Users_Edit.aspx?id=" & Me.UserPicker1.SelectedUsers(i))
            Next
        End If
    End Sub
    Private Sub ConfirmedImageButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ConfirmedImageButton1.Click
        msg.Clear()

        ' With nothing selected the handler warns and returns before any delete call.
        If Me.UserPicker1.SelectedUsers.Count < 1 Then
            msg.ShowWarning("Please select a user from the list first.")
            Return
        End If

        For i As Integer = 0 To Me.UserPicker1.SelectedUsers.Count - 1
            ' Each selected entry is converted with CInt; a value that is not numeric throws and
            ' stops the loop, leaving earlier deletions in place.
            Call MembershipServices.DeleteUserByID(CInt(Me.UserPicker1.SelectedUsers(i)))
        Next
        ' Runs only after every delete call has returned.
        Me.UserPicker1.LoadLastSearch()
    End Sub

End Class
