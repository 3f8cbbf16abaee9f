' Admin page for editing a manufacturer's company name, email address and postal address. On the
' first request the manufacturer ID from the query string is stored in ViewState and used to fill
' the form. On save the same ID is used to fetch the record again, the form values are copied onto
' it, and it is updated. After a successful save or a cancel the user goes back to the
' manufacturers list; a failed update stays on the page and shows an error.
Option Explicit On 
Option Strict On
Imports TorriTra.IXNOTRO.Core

Public Class Users_Manufacturers_Edit
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "


    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents CompanyName As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailAddress As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnCreateAccount As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents AddressControl1 As AddressControl
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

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
        Dim EditID As Integer

        ' Both permission checks run on every request, postbacks included, before any data is
        ' read.
        SOLNOROStore.CheckThisPage(Security.RolePermission.CatalogAdmin)
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanAdministerPeople)
        If Not Page.IsPostBack Then
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' The query string is read only on the first request; later postbacks get the ID from
        ' ViewState.
        If Not Page.IsPostBack Then
            'the id of the item being edited... if its 0, we are in "create new mode"
            EditID = 0
            If Not Request("editID") Is Nothing Then
                ' CInt throws if editID is not numeric, so a malformed query string fails here
                ' rather than loading nothing.
                EditID = CInt(Request("editID"))
            End If
            ' SaveButton_Click and LoadManufacturer both read the ID from here, so it must be set
            ' before either runs.
            Me.ViewState("EditID") = EditID


            LoadManufacturer()

        End If
    End Sub

    ''' <summary>
    ''' If no manufacturer matches the stored ID (such as 0 when editID is missing), the fields stay
    ''' blank and the address control keeps its default settings.
    ''' </summary>
    Sub LoadManufacturer()
        'And to load it

        Dim myManufacturer As Contacts.Manufacturer
        myManufacturer = ContactServices.Manufacturers.GetManufacturer(CType(Me.ViewState("EditID"), Integer))
        If Not myManufacturer Is Nothing Then
            'general stuff
            Me.CompanyName.Text = myManufacturer.DisplayName
            Me.EmailAddress.Text = myManufacturer.EmailAddress
            ' The address is loaded first, then the control is set to show every optional field
            ' and to require none of them.
            AddressControl1.LoadFromAddress(myManufacturer.Address)
            AddressControl1.ShowMiddleInitial = True
            AddressControl1.ShowCompanyName = True
            AddressControl1.ShowPhoneNumber = True
            AddressControl1.ShowFaxNumber = True
            AddressControl1.ShowWebSiteURL = True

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
        myManufacturer = Nothing
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("people_Manufacturers.aspx", True)
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCreateAccount.Click
        Dim myManufacturer As Contacts.Manufacturer


        msg.Clear()

        ' The record is fetched again by the ViewState ID, so only an existing manufacturer can be
        ' saved; if none is found, clicking save does nothing.
        myManufacturer = ContactServices.Manufacturers.GetManufacturer(CType(Me.ViewState("EditID"), Integer))
        If Not myManufacturer Is Nothing Then

            myManufacturer.DisplayName = Me.CompanyName.Text
            myManufacturer.EmailAddress = Me.EmailAddress.Text


            Dim AddressID As Integer
            ' GetAsAddress builds a new address from the form, so the stored address ID is kept
            ' and copied back. This way the update still refers to the same address record.
            AddressID = myManufacturer.Address.ID
            myManufacturer.Address = AddressControl1.GetAsAddress()
            myManufacturer.Address.ID = AddressID

            If ContactServices.Manufacturers.Update(myManufacturer) Then
                myManufacturer = Nothing
                ' Redirect with no second argument also ends the response, so nothing after this
                ' line runs on success.
                Response.Redirect("people_Manufacturers.aspx")
            Else
                myManufacturer = Nothing
                msg.ShowError("Couldn't Save Manufacturer")
            End If
        End If

    End Sub

End Class
