' Admin page for mailing lists: it shows them in a grid with a count, creates new ones, deletes
' them and sends the user to separate edit and send pages. Every request must pass two permission
' checks, one for viewing users and one for sending email, before anything else runs. The grid is
' filled on the first request and rebound after each create or delete. Row commands identify a
' list by the grid's data key for that row.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls

Imports TorriTra.IXNOTRO.Core

Public Class Users_MailingLists
    Inherits BaseAdminPage

    Protected WithEvents NewGroupName As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DeleteGroupButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents CountLabel As System.Web.UI.WebControls.Label
    Protected WithEvents dgLists As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents chkPrivate As System.Web.UI.WebControls.CheckBox
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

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

    ''' <summary>
    ''' Both permission checks run on every request, postbacks included, before any meta tags or
    ''' lists are loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanViewUsers})
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanSendEmail})

        If (Not Page.IsPostBack) Then
            ' set meta tag properties
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If


        If (Not Page.IsPostBack) Then
            LoadLists()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the grid from a freshly fetched table and updates the count label, so the page
    ''' reflects the store after each change.
    ''' </summary>
    Public Function LoadLists()
        Dim dt As DataTable = ContactServices.MailingLists.GetLists()
        Me.CountLabel.Text = dt.Rows.Count & " Lists Found"
        Me.dgLists.DataSource = dt
        dgLists.DataBind()
    End Function

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        ' The private checkbox is passed as 1 when checked and 0 otherwise, and the name is
        ' trimmed first.
        If (chkPrivate.Checked = True) Then
            ContactServices.MailingLists.CreateNewList(NewGroupName.Text.Trim, 1)
        Else
            ContactServices.MailingLists.CreateNewList(NewGroupName.Text.Trim, 0)
        End If
        LoadLists()
    End Sub

    ''' <summary>
    ''' The edit command goes to the edit page with the row's list ID in the query string; passing
    ''' True ends the current response.
    ''' </summary>
    Public Sub dgGroups_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgLists.EditCommand
        Response.Redirect("people_MailingLists_edit.aspx?editID=" & dgLists.DataKeys(e.Item.ItemIndex), True)
    End Sub

    Public Sub dgGroups_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgLists.DeleteCommand
        Dim listID As Integer = CType(dgLists.DataKeys(e.Item.ItemIndex), Integer)
        ContactServices.MailingLists.DeleteList(listID)
        LoadLists()
    End Sub

    Public Sub dgLists_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgLists.ItemDataBound

        ' Cell 4 holds the bound private flag as text. "1" puts an asterisk in cell 1; any other
        ' value puts a non-breaking space there so the cell still renders. This runs for every row
        ' type.
        If e.Item.Cells(4).Text = "1" Then
            e.Item.Cells(1).Text = "*"
        Else
            e.Item.Cells(1).Text = "&nbsp;"
        End If

    End Sub

    ''' <summary>
    ''' The grid's update command opens the send page for that list instead of updating the row in
    ''' place.
    ''' </summary>
    Public Sub dgLists_Update(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgLists.UpdateCommand
        Response.Redirect("people_MailingLists_Send.aspx?editID=" & dgLists.DataKeys(e.Item.ItemIndex), True)
    End Sub

End Class
