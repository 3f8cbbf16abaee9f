Imports TorriTra.IXNOTRO.Core
Imports System.Web

Partial Class configuration_shipping_USPS
    Inherits BaseAdminPage

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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

        ' Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.ManageSite})
        ' Both permissions are checked on every request, including save postbacks.
        SOLNOROStore.CheckThisPage(New Security.RolePermission() {Security.RolePermission.SystemConfig})

        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' Fields are filled only on first load. Refilling them on postback would overwrite the
        ' user's edits before btnSave_Click reads them.
        If Me.Page.IsPostBack = False Then

            Try

                inURL_USPS.Text = WebAppSettings.ShipUrlUsps
                USPSUsername.Text = WebAppSettings.ShippingUSPostalUsername
                USPSPassword.Text = WebAppSettings.ShippingUSPostalPassword
                USPSServer.Text = WebAppSettings.ShippingUSPostalServer
            Catch Exp As Exception
                ' If reading any setting fails, the exception is shown in msg and the fields after
                ' it are not filled.
                msg.ShowException(Exp)
            End Try
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Cancel writes nothing; edits are discarded.
        Response.Redirect("configuration_shipping.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click


        ' Clear earlier messages so only this save's result is shown.
        msg.Clear()

        Try
            ' Values are stored exactly as typed, with no trimming or checks. If one assignment
            ' throws, those before it have already been made, and "Changes Saved" is not shown.
            WebAppSettings.ShipUrlUsps = inURL_USPS.Text
            WebAppSettings.ShippingUSPostalUsername = USPSUsername.Text
            WebAppSettings.ShippingUSPostalPassword = USPSPassword.Text
            WebAppSettings.ShippingUSPostalServer = USPSServer.Text

            msg.ShowOK("Changes Saved")
        Catch Exp As Exception
            msg.ShowException(Exp)
        End Try
    End Sub

End Class
