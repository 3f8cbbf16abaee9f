' Lets an administrator edit the terms-agreement policy and the setting that requires customers to
' agree to it. On first load, the page fills the fields from the first policy row of the terms
' type. If no such policy exists, it redirects to admindefault.aspx. Saving writes the checkbox
' setting, then updates the policy by the id kept in inEditID.
Imports TorriTra.IXNOTRO.Core

Public Class configuration_terms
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

    Protected WithEvents inName As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkRequireAgree As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents DescriptionField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents inEditID As System.Web.UI.WebControls.TextBox

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.PermAdminSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.PermDevSettings)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        'load form
        If Page.IsPostBack = False Then
            chkRequireAgree.Checked = WebAppSettings.RequireTermsAgreement
            ' The empty table is replaced at once by the query result. Only row 0 is used if
            ' several rows come back.
            Dim dt As New DataTable
            dt = ContentServices.Policies.GetByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.TermsAgreement)
            If dt.Rows.Count > 0 Then
                ' The id is kept in a text box so btnSave_Click can pass it to Update. If the text
                ' is not an integer, CType there throws and the error is shown through msg.
                inEditID.Text = dt.Rows(0)("id")
                inName.Text = dt.Rows(0)("Name")
                DescriptionField.Text = dt.Rows(0)("description")
            Else
                Page.SmartNavigation = False
                ' Redirect without a second argument ends the response, so nothing after it in
                ' this request runs.
                response.redirect("admindefault.aspx")
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Passing True ends the current response, so no further page processing happens.
        Response.Redirect("admindefault.aspx", True)
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clears any earlier message so only this save's outcome is shown.
        msg.Clear()
        Try
            ' The setting is written before the policy update, so it stays changed even when
            ' Update returns False or throws.
            WebAppSettings.RequireTermsAgreement = chkRequireAgree.Checked
            If ContentServices.Policies.Update(CType(inEditID.Text, Integer), inName.Text, DescriptionField.Text) Then
                msg.ShowOK("Changes Saved")
            Else
                msg.ShowError("Error While Saving!")
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub


End Class
