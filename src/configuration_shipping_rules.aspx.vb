' Admin page for viewing and editing the shipping settings kept in WebAppSettings: the carrier
' URLs, the US Postal account and server, and the UPS account and license. Page_Load calls the
' permission checks on every request. On the first request only, it copies each setting into a
' text box and decides whether the UPS fields appear as editable boxes or as explanatory labels.
' btnSave_Click writes every text box back to WebAppSettings. The register and license buttons,
' and Cancel, leave this page by redirect.
Imports System
Imports System.Configuration
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.DataLayer
Imports System.Data.SqlClient

Public Class configuration_shipping_rules
    Inherits BaseAdminPage

    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents btnUPSLicense As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnUPSRegister As System.Web.UI.WebControls.ImageButton
    Protected WithEvents UPSLicense As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUPSLicense As System.Web.UI.WebControls.Label
    Protected WithEvents UPSUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUPSUsername As System.Web.UI.WebControls.Label
    Protected WithEvents UPSPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUPSPassword As System.Web.UI.WebControls.Label
    Protected WithEvents USPSUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents USPSPassword As System.Web.UI.WebControls.TextBox
    Protected WithEvents USPSServer As System.Web.UI.WebControls.TextBox
    Protected WithEvents inURL_USPS As System.Web.UI.WebControls.TextBox
    Protected WithEvents inURL_UPS As System.Web.UI.WebControls.TextBox
    Protected WithEvents inURL_FedEx As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblResponse As System.Web.UI.WebControls.Label
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(RolePermission.Admin)
        ' Both checks are called on every request, including postbacks, before any setting is
        ' shown or saved.
        SOLNOROStore.CheckThisPage(RolePermission.Configuration)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            Try
                inURL_USPS.Text = WebAppSettings.ShipUrlUsps
                inURL_UPS.Text = WebAppSettings.ShipUrlUps
                inURL_FedEx.Text = WebAppSettings.ShipUrlFedEx

                'US Postal
                USPSUsername.Text = WebAppSettings.ShippingUSPostalUsername
                USPSPassword.Text = WebAppSettings.ShippingUSPostalPassword
                USPSServer.Text = WebAppSettings.ShippingUSPostalServer

                UPSUsername.Text = WebAppSettings.ShippingUpsUsername
                UPSPassword.Text = WebAppSettings.ShippingUpsPassword

                lblUPSUsername.Text = "Please Register For a UPS Account"
                lblUPSPassword.Text = "Please Register For a UPS Account"

                ' Or evaluates both sides. If either the UPS username or the password is empty,
                ' both boxes are hidden and the register prompts appear instead. Example: username
                ' "x" with an empty password hides both boxes.
                If UPSUsername.Text.Length < 1 Or UPSPassword.Text.Length < 1 Then
                    UPSUsername.Visible = False
                    UPSPassword.Visible = False
                    lblUPSUsername.Visible = True
                    lblUPSPassword.Visible = True
                Else
                    UPSUsername.Visible = True
                    UPSPassword.Visible = True
                    lblUPSUsername.Visible = False
                    lblUPSPassword.Visible = False

                End If
                UPSLicense.Text = WebAppSettings.ShippingUpsLicense

                ' With no stored UPS license, the register button is hidden as well.
                If UPSLicense.Text.Length < 1 Then
                    btnUPSRegister.Visible = False
                End If

                ' In both branches the license text box is hidden and a label is shown. With a
                ' license, the label shows the license itself; without one, it asks the user to
                ' apply.
                If UPSLicense.Text.Length < 1 Then
                    lblUPSLicense.Text = "Please Apply for a License with UPS"
                    UPSLicense.Visible = False
                    lblUPSLicense.Visible = True
                Else
                    lblUPSLicense.Text = UPSLicense.Text
                    UPSLicense.Visible = False
                    lblUPSLicense.Visible = True
                End If


            Catch ex As Exception
                ' Any exception while loading shows its message and source. Controls filled before
                ' the failure keep their values.
                lblError.Text = ex.Message + " " + ex.Source
            End Try
        End If
    End Sub


    Public Sub btnUPSRegister_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
        ' Passing True ends the current response after the redirect.
        Response.Redirect("Configuration_Shipping_UPS_Register.aspx", True)

    End Sub

    Public Sub btnUPSLicense_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
        Response.Redirect("Configuration_Shipping_UPS_License.aspx", True)

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("Admindefault.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click


        'Just save the settings..

        lblError.Text = ""
        ' Both labels are cleared first so that a message from an earlier postback does not remain
        ' beside the new result.
        lblResponse.Text = ""
        Try


            'Save Settings
            WebAppSettings.ShipUrlUsps = CStr(inURL_USPS.Text)
            WebAppSettings.ShipUrlUps = CStr(inURL_UPS.Text)
            WebAppSettings.ShipUrlFedEx = CStr(inURL_FedEx.Text)

            'US Postal
            WebAppSettings.ShippingUSPostalUsername = CStr(USPSUsername.Text)
            WebAppSettings.ShippingUSPostalPassword = CStr(USPSPassword.Text)
            WebAppSettings.ShippingUSPostalServer = CStr(USPSServer.Text)

            WebAppSettings.ShippingUpsUsername = CStr(UPSUsername.Text)
            WebAppSettings.ShippingUpsPassword = CStr(UPSPassword.Text)
            WebAppSettings.ShippingUpsLicense = CStr(UPSLicense.Text)


            ' Set only after every assignment above has succeeded. If one throws, the settings
            ' before it stay saved, and the message and source appear with no space between them.
            lblResponse.Text = "Changes Saved"

        Catch ex As Exception
            lblError.Text = ex.Message + ex.Source
        End Try

    End Sub

End Class
