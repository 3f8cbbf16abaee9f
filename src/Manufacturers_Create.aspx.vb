' Creates a manufacturer contact from an admin form. The first load sets the page meta tags and
' makes AddressControl1 show the middle initial, company, phone, fax and web site fields while
' requiring none of its fields. Saving copies the company name, e-mail and address into a new
' Contacts.Manufacturer and hands it to ContactServices.Manufacturers.CreateNew. It then returns
' to the manufacturer list or shows an error. Cancel returns to the list without saving.
Imports TorriTra.IXNOTRO.Core

Partial Class Users_Manufacturers_Create
    Inherits BaseAdminPage

    Protected WithEvents FirstFocus1 As Global.MetaBuilders.WebControls.FirstFocus
    Protected WithEvents AddressControl1 As AddressControl

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Protected WithEvents btnCreateAccount As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not (Page.IsPostBack) Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            Me.AddressControl1.ShowMiddleInitial = True
            Me.AddressControl1.ShowCompanyName = True
            Me.AddressControl1.ShowPhoneNumber = True
            Me.AddressControl1.ShowFaxNumber = True
            Me.AddressControl1.ShowWebSiteURL = True
            ' Every listed Require flag is turned off, so the address block can be submitted
            ' blank.
            With Me.AddressControl1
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
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_Manufacturers.aspx", True)
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCreateAccount.Click
        ' Clearing first keeps an error from an earlier failed save from lingering beside the new
        ' result.
        msg.Clear()
        Dim objManufacturer As New Contacts.Manufacturer
        objManufacturer.DisplayName = Me.CompanyName.Text
        objManufacturer.EmailAddress = Me.EmailAddress.Text
        objManufacturer.Address = AddressControl1.GetAsAddress

        ' On failure the page stays put, so the entered values remain for another try. On success
        ' the redirect ends the response.
        If ContactServices.Manufacturers.CreateNew(objManufacturer) = True Then
            objManufacturer = Nothing
            Response.Redirect("people_Manufacturers.aspx")
        Else
            objManufacturer = Nothing
            msg.ShowError("Couldn't Save Manufacturer")
        End If
    End Sub
End Class
