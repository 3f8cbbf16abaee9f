Imports System.Web.UI.WebControls
Imports System.Linq
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content

Partial Class configuration_help_edit
    Inherits BaseAdminPage

#Region " IXNOTRO Methods "

    <DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Loads the page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.CorePermission)
        ' Both permission checks run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(Security.RolePermission.HelpSystem)

        If Not Me.Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Me.Page.IsPostBack Then
            'Check for ID
            Dim HelpID As String
            HelpID = Request.Params("id")

            ' In VB a string equals Nothing when it is null or empty, so a missing or blank id
            ' returns to the list.
            If HelpID = Nothing Then
                'I did not open this page intelligently, so let me quietly bow out
                Response.Redirect("content_help.aspx", True)
            Else

                'Load existing Help Item
                Dim dt As New Data.DataTable
                dt = ContentServices.Policies.GetByID(HelpID)

                ' An id with no matching row also sends the user back to the list.
                If dt.Rows.Count > 0 Then
                    ' The ID is kept in inEditID so the save handler can read it on postback.
                    inEditID.Text = HelpID
                    inName.Text = dt.Rows(0)("Name")
                    AnswerEditor.Text = dt.Rows(0)("description")
                Else
                    'Help ID not found - Redirect 
                    Me.Page.SmartNavigation = False
                    Response.Redirect("content_help.aspx")
                End If

            End If

        End If

    End Sub

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("content_help.aspx", True)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()

        ' CInt needs inEditID to hold a whole number; the list page opens again only when Update
        ' reports success.
        If (ContentServices.Policies.Update(CInt(inEditID.Text), inName.Text, AnswerEditor.Text)) Then

            Response.Redirect("content_help.aspx", True)

        Else
            ' On failure the page stays open and the entered values are kept.
            msg.ShowError("Error While Saving Section")
        End If

    End Sub

End Class
