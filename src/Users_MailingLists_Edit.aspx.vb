''' <summary>
''' Edits one mailing list: its name, its private flag and its member email addresses. The list id
''' arrives as the editID request parameter on first load and is kept in ViewState, which every
''' later postback handler reads. LoadListInfo and LoadMembers fill the form from the stored list.
''' Add and Remove change membership and then call LoadMembers to rebind, while Save writes the name
''' and flag and returns to the lists page.
''' </summary>
Public Class Users_MailingLists_Edit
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
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents UserPicker1 As UserPicker
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnBackToList As System.Web.UI.WebControls.ImageButton

    Protected WithEvents NameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents MemberList As System.Web.UI.WebControls.ListBox

    Protected WithEvents AddButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents RemoveButton As System.Web.UI.WebControls.ImageButton

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents SaveInfoButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkPrivate As System.Web.UI.WebControls.CheckBox

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Put user code to initialize the page here
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AdminPanel)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ContactServices)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

        End If
        ' editID is read only on the first request, and postbacks rely on ViewState instead. This
        ' lets add, remove and save keep targeting the same list without the parameter.
        If Not Page.IsPostBack Then

            Dim ListID As String

            ' Without editID, ListID stays unset and LoadMembers binds nothing.
            If Not Request.Params("editID") Is Nothing Then
                ListID = CStr(Request.Params("editID"))
                ViewState("ListID") = ListID
            End If

            LoadListInfo()
            LoadMembers()

        End If
    End Sub

    Public Sub LoadListInfo()
        Dim dt As DataTable = TorriTra.IXNOTRO.Core.ContactServices.MailingLists.GetListInfo(CStr(ViewState("ListID")))
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            NameField.Text = CStr(dt.Rows(0)("name"))
            ' Only a stored value of "1" marks the list private, and SaveGeneralInfo writes back 1
            ' or 0 to match.
            If dt.Rows(0)("private") = "1" Then
                chkPrivate.Checked = True
            Else
                chkPrivate.Checked = False
            End If

        End If
        dt = Nothing
    End Sub
    Public Sub LoadMembers()
        If Not ViewState("ListID") Is Nothing Then

            ' Clearing first keeps a rebind after add or remove from leaving old entries in the
            ' box.
            MemberList.Items.Clear()

            ' GetMembers takes an integer id, so editID must be a numeric string for CInt to
            ' convert it.
            MemberList.DataSource = TorriTra.IXNOTRO.Core.ContactServices.MailingLists.GetMembers(CInt(ViewState("ListID")))
            ' The email address is both the text and the value, so RemoveButton_Click passes the
            ' address, not a member id, to RemoveMember.
            MemberList.DataTextField = "emailAddress"
            MemberList.DataValueField = "emailAddress"
            MemberList.DataBind()

        End If
    End Sub


    Private Sub btnBackToList_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBackToList.Click
        Response.Redirect("people_MailingLists.aspx", True)
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles RemoveButton.Click

        Dim li As ListItem
        ' Every selected address is removed one call at a time, and the list is then rebound once
        ' from the stored members.
        For Each li In MemberList.Items
            If li.Selected Then

                TorriTra.IXNOTRO.Core.ContactServices.MailingLists.RemoveMember(CInt(ViewState("ListID")), li.Value)

            End If
        Next

        LoadMembers()

    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddButton.Click

        Dim i As Int32
        ' Each picked user id is resolved to its user record, and only that user's Email is added.
        ' The list therefore stores addresses, not user ids.
        For i = 0 To UserPicker1.SelectedUsers.Count - 1
            TorriTra.IXNOTRO.Core.ContactServices.MailingLists.AddMember(CType(ViewState("ListID"), Integer), TorriTra.IXNOTRO.Core.MembershipServices.GetUserByID(CType(UserPicker1.SelectedUsers(i), Integer)).Email)
        Next

        LoadMembers()

    End Sub


    Public Sub SaveGroup()
        SaveGeneralInfo()
        ' Redirect with endResponse True ends the request, so nothing after the save runs on this
        ' page.
        Response.Redirect("people_MailingLists.aspx", True)
    End Sub

    Public Sub SaveGeneralInfo()
        If chkPrivate.Checked = True Then
            TorriTra.IXNOTRO.Core.ContactServices.MailingLists.UpdateList(CType(ViewState("ListID"), Integer), NameField.Text.Trim, 1)
        Else
            TorriTra.IXNOTRO.Core.ContactServices.MailingLists.UpdateList(CType(ViewState("ListID"), Integer), NameField.Text.Trim, 0)
        End If
    End Sub

    Private Sub SaveInfoButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SaveInfoButton.Click
        SaveGroup()
    End Sub

End Class
