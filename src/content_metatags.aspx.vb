' Lets an administrator view and edit the store-wide meta keywords and meta description held in
' WebAppSettings. On the first request, Page_Load copies both stored values into the page's own
' meta tag controls and into the two text boxes. Save writes the text boxes back to WebAppSettings
' when validation passes and reports the result through msg. Cancel returns to admindefault.aspx
' without saving.
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.Shipping

Public Class content_metatags
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents inKeywords As System.Web.UI.WebControls.TextBox
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents inDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary

#End Region

    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Code Behind "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both permission checks run on every request, postbacks included, and Page_Load runs
        ' before the Save or Cancel click handler.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage( _
            New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.StoreAdministrator})
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.ManageMetaTagSettings})

        ' The meta tag controls are assigned only on the first request and are not reassigned on
        ' postback.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

        ' Put user code to initialize the page here
        If Not Page.IsPostBack Then
            ' The text boxes are filled only on the first request, so a postback from Save carries
            ' the administrator's edited text instead of the stored values.
            Try

                inKeywords.Text = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
                inDescription.Text = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            Catch ex As Exception
                ' A failure while reading the settings is shown in the message control rather than
                ' ending the request.
                msg.ShowException(ex)
            End Try
        End If

    End Sub

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click

        Response.Redirect("admindefault.aspx")

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click

        ' Clearing first keeps a message from an earlier request from showing beside this result.
        msg.Clear()
        ' Nothing is written unless every validator on the page passes; valSummary lists any
        ' failures.
        If Page.IsValid Then

            Try

                ' Keywords are written before the description, so if the second assignment throws,
                ' the first has already been applied.
                TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords = inKeywords.Text
                TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription = inDescription.Text

                msg.ShowOK("Changes Saved")

            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If

    End Sub

End Class
