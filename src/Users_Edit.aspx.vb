Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Membership
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Contacts

Partial Class Users_Edit
    Inherits BaseAdminPage

#Region "Page Load Logic"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: This method call is required by the Web Form Designer
        ' Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Both permission checks run on every request, postbacks included, before any user data is
    ''' read. The ID from the query string is read only on first load and kept in ViewState, so
    ''' later postbacks keep working on the same user.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Security Check
        SOLNOROStore.CheckThisPage(RolePermission.ManageSecurityAndLogs)
        SOLNOROStore.CheckThisPage(RolePermission.ManageUsers)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            ' Without an id parameter, ViewState("UserID") stays Nothing, and CType of Nothing to
            ' Integer gives 0, so the user is then looked up by ID 0.
            If Request.Params("id") IsNot Nothing Then
                Dim id As String = Request.Params("id")
                ViewState("UserID") = id
            End If
            ' The fields are filled only on first load; on postbacks they keep the values the
            ' browser posted.
            LoadUserInfo()
        End If
    End Sub

#End Region

    Public Sub LoadUserInfo()
        ' The user is fetched fresh from storage on each call rather than kept between requests.
        Dim user As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))
        If user IsNot Nothing Then
            ' The group handlers and LoadGroups find roles by this user name, not by ID, so it
            ' must be stored before LoadGroups runs below.
            ViewState("UserName") = user.UserName
            inUsername.Text = user.UserName
            inFirstName.Text = user.FirstName
            inLastName.Text = user.LastName
            chkTaxExempt.Checked = user.TaxExempt
            ' The pricing level is matched as text here, and Save reads it back with CInt from
            ' SelectedValue.
            lstPricingLevel.SelectByValue(CStr(user.PricingLevel))

        Else
            msg.ShowError("Couldn't Load User!")
        End If

        ' In the shown calls this runs only on first load, so the address list is bound only when
        ' the user was found.
        If Not Page.IsPostBack AndAlso user IsNot Nothing Then
            LoadAddresses(user.Addresses)
        End If
        user = Nothing

        ' LoadGroups runs even when no user was found; on first load ViewState("UserName") is then
        ' still Nothing.
        LoadGroups()
    End Sub
#Region "User Properties Tab"

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_Users.aspx", True)
    End Sub

    Private Sub SaveChangesButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SaveChangesButton.Click
        msg.Clear()
        If Save() Then Response.Redirect("people_users.aspx")
    End Sub

    ''' <summary>
    ''' Returns True only when UpdateUser finishes without throwing. A missing user or a
    ''' BVMembershipUserException leaves it False and shows a message. Other exception types are not
    ''' caught here.
    ''' </summary>
    Private Function Save() As Boolean
        Dim bRet As Boolean = False
        Dim user As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))
        If user IsNot Nothing Then
            user.UserName = inUsername.Text.Trim()
            ViewState("UserName") = user.UserName
            ' Email is taken from the same user name box, so the login name and the email address
            ' are saved as the same value.
            user.Email = inUsername.Text.Trim()
            user.FirstName = inFirstName.Text.Trim()
            user.LastName = inLastName.Text.Trim()
            user.TaxExempt = chkTaxExempt.Checked
            user.PricingLevel = CInt(lstPricingLevel.SelectedValue)

            Try
                MembershipServices.UpdateUser(user)
                bRet = True
            Catch ex As BVMembershipUserException
                ' UserRejected gets a fixed message; any other status shows the exception's own
                ' text.
                Select Case (DirectCast(ex, BVMembershipUserException).Status)
                    Case CreateUserStatus.UserRejected
                        msg.ShowError("Update to user account failed.")
                    Case Else
                        msg.ShowError(ex.Message)
                End Select
            End Try

        Else
            msg.ShowError("Couldn't Load User!")
        End If
        Return bRet
    End Function

    Private Sub ResetPassword_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ResetPassword.Click
        msg.Clear()
        ' A trimmed length over 5 means at least 6 characters. The untrimmed text is what gets
        ' encoded, so leading and trailing spaces become part of the password.
        If NewPassword.Text.Trim.Length > 5 Then
            Dim user As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))
            If user IsNot Nothing Then
                Dim m As New TorriTra.Encryption.MD5Encryption
                ' The password is encoded with the user's existing salt, which is left unchanged.
                user.Password = m.Encode(NewPassword.Text, user.Salt)
                Try
                    MembershipServices.UpdateUser(user)
                    msg.ShowOK("Password reset to: " & NewPassword.Text)
                    NewPassword.Text = ""
                Catch ex As BVMembershipUserException
                    Select Case (DirectCast(ex, BVMembershipUserException).Status)
                        Case CreateUserStatus.UserRejected
                            msg.ShowError("Update to user account failed.")
                        Case Else
                            msg.ShowError(ex.Message)
                    End Select
                End Try

            Else
                msg.ShowError("Couldn't Load User!")
            End If
        Else
            msg.ShowWarning("New password must be at least 6 characters long")
        End If
    End Sub

#End Region

#Region "User Groups Tab"

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddButton.Click
        Dim i As ListItem
        Dim nameList As New ArrayList
        For Each i In NonMemberList.Items
            If i.Selected Then
                nameList.Add(i.Value)
            End If
        Next
        ' The array is sized from the count of selected items. With nothing selected, the upper
        ' bound is -1, which gives an empty array.
        Dim names(nameList.Count - 1) As String
        nameList.CopyTo(names)
        ' LoadGroups then rebinds both boxes from storage, so the added roles move from the
        ' non-member box to the member box.
        SecurityServices.Roles.AddUserToRoles(CType(ViewState("UserName"), String), names)
        LoadGroups()
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles RemoveButton.Click
        Dim i As ListItem
        Dim nameList As New ArrayList
        For Each i In MemberList.Items
            If i.Selected Then
                nameList.Add(i.Value)
            End If
        Next
        Dim names(nameList.Count - 1) As String
        nameList.CopyTo(names)
        SecurityServices.Roles.RemoveUserFromRoles(CType(ViewState("UserName"), String), names)
        LoadGroups()
    End Sub

    Public Sub LoadGroups()
        ' Both boxes come from storage on each call: the user's roles and the roles the user does
        ' not hold.
        MemberList.DataSource = SecurityServices.Roles.GetRolesForUser(CType(ViewState("UserName"), String))
        MemberList.DataBind()
        NonMemberList.DataSource = SecurityServices.Roles.GetNonRolesForUser(CType(ViewState("UserName"), String))
        NonMemberList.DataBind()
    End Sub
#End Region

#Region "Address Book Tab"

    ''' <summary>
    ''' The DataList item index matches the position in this collection, and the edit and delete
    ''' handlers pass that index on.
    ''' </summary>
    Public Sub LoadAddresses(ByRef addressBook As AddressCollection)
        AddressList.DataSource = addressBook
        AddressList.DataBind()
    End Sub

    Private Sub btnEditPricingLevels_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEditPricingLevels.Click
        ' The redirect follows whether or not Save returned True.
        Save()
        Response.Redirect("people_pricingLevels.aspx?id=" & ViewState("UserID"))
    End Sub

    Private Sub btnNewAddress_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNewAddress.Click
        Save()
        Response.Redirect("people_users_edit_address.aspx?CreateMode=1&userID=" & ViewState("UserID"))
    End Sub

    Private Sub AddressList_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles AddressList.EditCommand
        Save()
        ' ItemIndex is the row's position in the bound address list, for example 0 for the first
        ' address, and it is sent to the address page as index.
        Dim i As Integer = e.Item.ItemIndex
        Response.Redirect("people_users_edit_address.aspx?index=" & i & "&userID=" & ViewState("UserID"))
    End Sub

    Private Sub AddressList_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles AddressList.DeleteCommand
        ' Save runs first so that pending form edits are stored. The address is then removed from
        ' a freshly fetched copy of the user.
        Save()
        Dim user As UserAccount = MembershipServices.GetUserByID(CType(ViewState("UserID"), Integer))
        If user IsNot Nothing Then
            Dim i As Integer = e.Item.ItemIndex
            ' The row position is used as the collection index, so this relies on the stored
            ' address order matching the order bound in LoadAddresses.
            user.Addresses.RemoveAt(i)
            MembershipServices.UpdateUser(user)
            LoadAddresses(user.Addresses)
        End If
    End Sub

    Private Sub AddressList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataListItemEventArgs) Handles AddressList.ItemDataBound
        ' Header, footer and separator rows carry no Address data item, so only item and
        ' alternating item rows are filled.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim addressDisplay As Label = CType(e.Item.FindControl("AddressDisplay"), Label)
            If addressDisplay IsNot Nothing Then
                addressDisplay.Text = ContactServices.Addresses.ToHtmlString(DirectCast(e.Item.DataItem, Address))
            End If
        End If
    End Sub

#End Region

End Class
