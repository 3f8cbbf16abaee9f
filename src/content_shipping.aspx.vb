Imports System.Data.SqlClient
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Staff page for editing the shipping policy text. It loads the stored text on the first request
''' and saves it on Save.
''' </summary>
Public Class content_shipping
    Inherits BaseAdminPage
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents ShippingPolicyField As System.Web.UI.WebControls.TextBox

    '[ This Designer PlaceHolder Constructor cannot be modified by the code editor. ]
    Private designerPlaceholderDeclaration As Object
    '[ End of Designer PlaceHolder Constructor ]

#Region " Web Form Designer Generated Code "

    '[ This call is required by the Web Form Designer, do not use the code editor to change it. ]
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '[ CODEGEN: This method call is required by the Web Form Designer, do not modify using the code editor. ]
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.CatalogContent)
        ' Two permissions are checked, one after the other, before anything is loaded.
        SOLNOROStore.CheckThisPage(Security.RolePermission.StoreSettings)

        'attempt to move meta content to master page
        If Me.Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' Only the first request fills the box. On a Save postback, Page_Load runs before the
        ' click handler, so refilling here would overwrite the staff edits with the stored text.
        If Me.Page.IsPostBack = False Then
            Try
                ShippingPolicyField.Text = ContentServices.Policies.GetDescriptionOnlyByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.Shipping)
            Catch ex As Exception
                ' If loading fails, the box stays empty and the error appears in msg.
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Leaves without saving, so unsaved edits are dropped.
        Response.Redirect("admindefault.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clearing first means only this save's outcome is shown.
        msg.Clear()
        If Page.IsValid Then
            Try
                ' The text is trimmed before saving, so text made only of whitespace is saved as
                ' an empty string.
                ContentServices.Policies.UpdateDescriptionOnlyByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.Shipping, ShippingPolicyField.Text.Trim)
                msg.ShowOK("Changes Saved")
            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If

    End Sub

End Class
