Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class configuration_contact
    Inherits BaseAdminPage

    Protected WithEvents valSummary As ValidationSummary
    Protected WithEvents btnCancel As ImageButton

    Protected WithEvents ContactEmail As TextBox
    Protected WithEvents SiteName As TextBox
    Protected WithEvents Copyright As TextBox
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents AddressControl1 As AddressControl
    Protected WithEvents OtherContactInfo As TextBox

    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents btnSave As ImageButton
#Region " Web Form Designer Generated Code "

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any control is
        ' touched.
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CoreSettings)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ViewContent)
        Dim adr As TorriTra.IXNOTRO.Core.Contacts.Address

        ' These settings sit outside the postback test, so they are applied on every request.
        ' Every address field is optional, so a partial address can be saved.
        AddressControl1.ShowCompanyName = True
        AddressControl1.ShowFaxNumber = True
        AddressControl1.ShowMiddleInitial = False
        AddressControl1.ShowPhoneNumber = True
        AddressControl1.ShowWebSiteURL = True

        AddressControl1.RequireCompany = False
        AddressControl1.RequireFax = False
        AddressControl1.RequireFirstName = False
        AddressControl1.RequireLastName = False
        AddressControl1.RequirePhone = False
        AddressControl1.RequireWebSiteURL = False
        With AddressControl1
            .RequireAddress = False
            .RequireCity = False
            .RequirePostalCode = False
            .RequireRegion = False
        End With

        ' Fields are filled only on the first request, so on postback the posted edits survive for
        ' btnSave_OnClick to read.
        If (Not Page.IsPostBack) Then
            ' The meta tags are set outside the Try, so a failure here does not reach msg.
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

            Try
                SiteName.Text = TorriTra.IXNOTRO.Core.WebAppSettings.SiteName
                Copyright.Text = TorriTra.IXNOTRO.Core.WebAppSettings.Copyright
                ContactEmail.Text = TorriTra.IXNOTRO.Core.WebAppSettings.ContactEmail

                'load the address valies
                adr = TorriTra.IXNOTRO.Core.WebAppSettings.ContactAddress
                AddressControl1.LoadFromAddress(adr)

                LoadOtherContactInfo()


            Catch ex As Exception
                ' An exception leaves the fields after the failing assignment unfilled.
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Public Sub btnCancel_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
        Page.SmartNavigation = False
        Response.Redirect("content_contact.aspx")
    End Sub

    Public Sub btnSave_OnClick(ByVal Sender As Object, ByVal E As ImageClickEventArgs)
        Dim adr As TorriTra.IXNOTRO.Core.Contacts.Address

        msg.Clear()

        ' Both page validators and the address control's own Validate must pass; AndAlso skips the
        ' address check when the page is already invalid.
        If (Page.IsValid AndAlso AddressControl1.Validate) Then
            Try
                TorriTra.IXNOTRO.Core.WebAppSettings.SiteName = SiteName.Text
                TorriTra.IXNOTRO.Core.WebAppSettings.Copyright = Copyright.Text

                'save contact email address
                TorriTra.IXNOTRO.Core.WebAppSettings.ContactEmail = ContactEmail.Text

                'save the contact address
                adr = AddressControl1.GetAsAddress()
                ' A null address leaves the stored ContactAddress unchanged.
                If (adr IsNot Nothing) Then
                    TorriTra.IXNOTRO.Core.WebAppSettings.ContactAddress = adr
                End If

                'save other contact info
                TorriTra.IXNOTRO.Core.ContentServices.Policies.Update(CInt(Me.ViewState("OtherContactInfoPolicyID")), "", OtherContactInfo.Text)

                ' Reached only when every write succeeded; on an exception, the writes made before
                ' it remain.
                msg.ShowOK("Changes Saved")
            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If
    End Sub

    Private Sub LoadOtherContactInfo()
        Dim dt As New DataTable

        ' Only the first row of the OtherContactInfo policy type is used.
        dt = TorriTra.IXNOTRO.Core.ContentServices.Policies.GetByType(TorriTra.IXNOTRO.Core.Content.PolicyTypes.OtherContactInfo)

        If (dt.Rows.Count > 0) Then
            ' Kept in view state so the save postback updates this same row. With no rows nothing
            ' is stored, and CInt of the missing value makes the save pass 0 as the id.
            Me.ViewState("OtherContactInfoPolicyID") = dt.Rows(0).Item("id")
            OtherContactInfo.Text = CStr(dt.Rows(0).Item("description"))
        End If
    End Sub

End Class
