' Admin page that edits one vendor's display name, email address and address. On first load it
' takes the vendor ID from the editID request value, keeps it in view state and fills the form
' through LoadVendor. On save it reads the vendor again by that same ID, copies the form values
' onto it and calls Update, returning to the vendor list on success. Both handlers depend on the
' ID stored in view state during the first request.
Imports System.Web.UI.WebControls
Imports BVSoftware.SQLUtilities
Imports TorriTra.IXNOTRO.Core
Imports System.Data.SqlClient

Partial Class Users_Vendors_Edit
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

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
        'Put user code to initialize the page here


        SOLNOROStore.CheckThisPage(Security.RolePermission.LoginToAdmin)
        ' Both permission checks run before any vendor data is read or written.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageUsers_Vendors)

        If (Not Page.IsPostBack) Then
            'setup the meta tags
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            Dim id As Integer = 0
            ' With no editID value the ID stays 0 and is stored as is.
            If Not (Request("editID") Is Nothing) Then
                id = CInt(Request("editID"))
            End If
            ' LoadVendor and SaveButton_Click read the ID from view state, not from the request,
            ' so postbacks keep editing the vendor chosen on first load.
            ViewState("EditID") = id
            LoadVendor()
        End If

    End Sub

    Sub LoadVendor()
        Dim vtr As Contacts.Vendor = ContactServices.Vendors.GetVendor(CInt(ViewState("EditID")))
        ' If no vendor comes back, the form stays blank and the address control is not configured.
        If (vtr IsNot Nothing) Then

            CompanyName.Text = vtr.DisplayName
            EmailAddress.Text = vtr.EmailAddress

            With AddressControl1
                .LoadFromAddress(vtr.Address)
                'handle what is shown
                .ShowMiddleInitial = True
                .ShowCompanyName = True
                .ShowPhoneNumber = True
                .ShowFaxNumber = True
                .ShowWebSiteURL = True
                'What is required
                .RequireCompany = False
                .RequireFax = False
                .RequireFirstName = False
                .RequireLastName = False
                .RequirePhone = False
                .RequireWebSiteURL = False

                .RequireAddress = False
                .RequireCity = False

                .RequirePostalCode = False
                .RequireRegion = False
            End With

        End If
        vtr = Nothing

    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_Vendors.aspx", True)
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCreateAccount.Click
        msg.Clear()
        ' The vendor is read again rather than rebuilt, so any stored fields this form does not
        ' show keep their values through Update.
        Dim vtr As Contacts.Vendor = ContactServices.Vendors.GetVendor(CInt(ViewState("EditID")))
        If (vtr IsNot Nothing) Then

            vtr.DisplayName = CompanyName.Text
            vtr.EmailAddress = EmailAddress.Text
            ' The control returns a whole address object, so the old ID is kept here and put back
            ' on it, and the vendor keeps the same address ID.
            Dim id As Integer = vtr.Address.ID
            vtr.Address = AddressControl1.GetAsAddress()
            vtr.Address.ID = id

            If ContactServices.Vendors.Update(vtr) Then
                vtr = Nothing
                Me.Response.Redirect("people_Vendors.aspx")
            Else
                vtr = Nothing
                msg.ShowError("Couldn't Save Vendor")
                Exit Sub
            End If
        End If

    End Sub

End Class
