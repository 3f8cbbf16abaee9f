Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content
Imports BVSoftware.SQLUtilities
Imports TorriTra.WebControls

Public Class configuration_help
    Inherits BaseAdminPage

#Region " Code to handle moving of policies"

    Protected WithEvents btnAddNewPolicy As System.Web.UI.WebControls.ImageButton
    Protected WithEvents inMaxSort As System.Web.UI.WebControls.TextBox
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents dgPolicy As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents EditButton As System.Web.UI.WebControls.ImageButton

#End Region

#Region " Windows Form Designer generated code "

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

        ' Both permissions are checked, each in its own call.
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.GeneralSettings})
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.CreateNewEditContent})

        If Not (Page.IsPostBack) Then 'First time the page is loaded

            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

        End If


        ' The grid is bound only on first load. Postbacks keep it from view state, and each
        ' handler that changes data calls LoadPolicies itself.
        If Not (Page.IsPostBack) Then 'First time the page is loaded

            LoadPolicies()

        End If


    End Sub

    Public Sub LoadPolicies()

        Try

            Dim rowsPolicys As DataTable = ContentServices.Policies.GetByType(PolicyTypes.HelpDoc)

            If rowsPolicys.Rows.Count > 0 Then
                ' The last row's sortorder is taken as the highest. inMaxSort keeps it across the
                ' postback for btnAddNewPolicy_OnClick to place the new entry after it.
                inMaxSort.Text = rowsPolicys.Rows(rowsPolicys.Rows.Count - 1).Item("sortorder")
            Else
                inMaxSort.Text = "0"
            End If

            ' Databind the table

            dgPolicy.DataSource = rowsPolicys
            dgPolicy.DataBind()
        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub

    Public Sub MoveUp(ByVal ID As String)

        '' Take the selected section, order number and move up by one.

        ContentServices.Policies.MoveUp(ID, PolicyTypes.HelpDoc)

        ' Reload so the grid and inMaxSort show the new order.
        LoadPolicies()

    End Sub

    Public Sub MoveDown(ByVal ID As String)

        '' Take the selected section, order number and move down by one.

        ContentServices.Policies.MoveDown(ID, PolicyTypes.HelpDoc)

        LoadPolicies()

    End Sub

    Public Sub DeleteSection(ByVal id As String)
        ContentServices.Policies.Delete(CInt(id))
        LoadPolicies()
    End Sub


    Public Sub btnAddNewPolicy_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
        msg.Clear()
        Dim maxCnt As Integer

        ' Convert.ToInt32 throws on non-numeric text, and this runs before the Try. Example: "5"
        ' gives the new entry sort order 6, while "0" or less gives 1.
        If (Convert.ToInt32(inMaxSort.Text) > 0) Then
            maxCnt = Convert.ToInt32(inMaxSort.Text) + 1
        Else
            maxCnt = 1
        End If

        Try

            Dim PolicyID As Integer = ContentServices.Policies.CreateNew("New Question", "New Answer", "2", maxCnt.ToString)
            ' Any ID of zero or below is treated as a failed create.
            If (PolicyID > 0) Then
                Page.SmartNavigation = False
                Response.Redirect("content_help_edit.aspx?id=" & PolicyID)
            Else
                msg.ShowError("Couldn't Create New Section!")
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

#Region " DataGrid Item Click Handlers"

    Public Sub dgPolicy_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgPolicy.DeleteCommand

        ' Store the key value of the selected row in datagrid
        Dim categoryid As String

        ' Store the key value of the selected row in dgPolicy
        categoryid = dgPolicy.DataKeys(e.Item.ItemIndex)
        ' CInt throws if the grid key is not numeric. Reloading afterwards also refreshes
        ' inMaxSort.
        ContentServices.Policies.Delete(CInt(categoryid))
        LoadPolicies()

    End Sub

    Public Sub dgPolicy_Edit(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgPolicy.EditCommand

        ' Store the key value of the selected row in datagrid
        Dim categoryid As String

        ' Store the key value of the selected row in dgPolicy
        categoryid = dgPolicy.DataKeys(e.Item.ItemIndex)
        ' Passing True ends the response here, so nothing after this line runs.
        Response.Redirect("content_help_edit.aspx?id=" & categoryid, True)

    End Sub

    ''' <summary>
    ''' The grid's Update command moves a row up.
    ''' </summary>
    Public Sub dgPolicy_Up(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgPolicy.UpdateCommand

        ' Store the key value of the selected row in datagrid
        Dim contentid As String

        ' Store the key value of the selected row in dgPolicy
        contentid = dgPolicy.DataKeys(e.Item.ItemIndex)

        MoveUp(contentid)

    End Sub

    ''' <summary>
    ''' The grid's Cancel command moves a row down.
    ''' </summary>
    Public Sub dgPolicy_Down(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgPolicy.CancelCommand

        Dim contentid As String

        contentid = dgPolicy.DataKeys(e.Item.ItemIndex)

        MoveDown(contentid)

    End Sub

#End Region

End Class
