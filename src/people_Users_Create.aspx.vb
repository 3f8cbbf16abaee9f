Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Security

''' <summary>
''' Creates a user account (the Users page's Add New User button leads here) and opens it in the
''' user edit page, where groups, pricing level and addresses are set.
''' </summary>
Public Class People_Users_Create
    Inherits BaseAdminPage

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents inUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents inPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents inFirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents inLastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(RolePermission.ManageUsers)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_Users.aspx", True)
    End Sub

    ''' <summary>
    ''' The username is also the email address, as on the edit page. On success the new user opens
    ''' in the edit page; otherwise the reason is shown and nothing is created.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        Dim user As UserAccount = Nothing
        Try
            user = MembershipServices.CreateUser(inUsername.Text.Trim(), inPassword.Text, inUsername.Text.Trim(), inFirstName.Text.Trim(), inLastName.Text.Trim())
        Catch ex As BVMembershipUserException
            msg.ShowError(ex.Message)
        End Try
        If user IsNot Nothing Then Response.Redirect("people_Users_Edit.aspx?id=" & user.ID)
    End Sub

End Class
