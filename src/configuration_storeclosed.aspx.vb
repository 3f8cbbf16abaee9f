' Admin page that opens or closes the store and edits the text shown while it is closed, both kept
' in WebAppSettings. Page_Load runs two permission checks, fills the meta tags and, on the first
' request only, loads the description and checkbox from the settings; the open or closed status
' message is set on every request. Saving writes both fields back and then sets the status message
' again from the stored flag.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core

Public Class configuration_storeclosed
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents chkStoreClosed As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DescriptionField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msgStatus As TorriTra.WebControls.WebPageMessage
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both checks run on every request, postbacks included, before any setting is read.
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanView)
        SOLNOROStore.CheckThisPage(Security.RolePermission.SettingsEdit)


        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' On a save postback this runs before btnSave_Click, so it still shows the old state until
        ' btnSave_Click sets the message again.
        If WebAppSettings.StoreClosed Then
            msgStatus.ShowWarning("The store is currently closed!")
        Else
            msgStatus.ShowInformation("The store is currently open")
        End If

        ' Fields are filled only on the first request so that values the user posted are not
        ' overwritten before btnSave_Click reads them.
        If Page.IsPostBack = False Then
            DescriptionField.Text = WebAppSettings.StoreClosedDescription
            chkStoreClosed.Checked = WebAppSettings.StoreClosed
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Passing True ends the current response, so no further page code runs after the redirect.
        Response.Redirect("content_Homepage.aspx", True)

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        WebAppSettings.StoreClosedDescription = DescriptionField.Text
        WebAppSettings.StoreClosed = chkStoreClosed.Checked
        msg.ShowOK("Changes Saved")

        ' Reads the stored flag back rather than the checkbox, so the status message matches what
        ' was saved.
        If WebAppSettings.StoreClosed Then
            msgStatus.ShowWarning("The store is currently closed!")
        Else
            msgStatus.ShowInformation("The store is currently open")
        End If
    End Sub


End Class
