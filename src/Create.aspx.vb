' Lets an admin create a vendor from a company name, an email address and an address, then save
' it. On the first request only, the page sets its meta tags from the site settings and sets up
' the address control to show the extra fields and require none of them. The create button builds
' a Vendor from the form and passes it to ContactServices.Vendors.CreateNew. If that succeeds, the
' page goes back to the vendor list; if not, it stays and shows an error. Cancel returns to the
' list without saving.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Content


Public Class Users_Vendors_Create
    Inherits BaseAdminPage

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents btnCreateAccount As System.Web.UI.WebControls.ImageButton

    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton

    Protected WithEvents CompanyName As System.Web.UI.WebControls.TextBox
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents EmailAddress As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents AddressControl1 As AddressControl

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            AddressControl1.ShowMiddleInitial = True
            AddressControl1.ShowCompanyName = True
            AddressControl1.ShowPhoneNumber = True
            AddressControl1.ShowFaxNumber = True
            AddressControl1.ShowWebSiteURL = True
            ' Every Require flag is set to False, so the address control demands none of its
            ' fields; a vendor can be saved with any of them left blank.
            With AddressControl1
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
        ' Passing True ends the current response, so no further page processing runs after the
        ' redirect.
        Response.Redirect("people_Vendors.aspx", True)
    End Sub


    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCreateAccount.Click

        ' Clears any earlier error so a failed attempt's message does not stay on screen after a
        ' retry.
        msg.Clear()

        Dim vendor As New TorriTra.IXNOTRO.Core.Contacts.Vendor()
        'Set the data by accessing the instances in the properies

        vendor.DisplayName = CompanyName.Text
        vendor.EmailAddress = EmailAddress.Text
        ' GetAsAddress builds the vendor's address from whatever the address control's fields
        ' hold, blank ones included.
        vendor.Address = AddressControl1.GetAsAddress

        ' CreateNew reports success as a Boolean. True leaves for the list; False keeps the user
        ' on this page with the entered values so they can try again.
        If TorriTra.IXNOTRO.Core.ContactServices.Vendors.CreateNew(vendor) Then
            vendor = Nothing
            Response.Redirect("people_Vendors.aspx")
        Else
            vendor = Nothing
            msg.ShowError("Couldn't Save Vendor")
        End If

    End Sub

End Class
