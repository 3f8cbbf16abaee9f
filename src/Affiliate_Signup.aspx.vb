Imports System.Web
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Contacts
Imports TorriTra.IXNOTRO.Core.ImageHelper
Imports System.Web.UI.WebControls

Partial Class Affiliate_Signup
    Inherits BaseStorePage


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

    ''' <summary>
    ''' Meta tags, stylesheet, button images and address options are set only on the first request.
    ''' Signup panel visibility is set on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
            PageTitle = ("Sign Up")
            btnCancel.ImageUrl = ImageHelper.GetThemedButton("Cancel.gif")
            btnSave.ImageUrl = ImageHelper.GetThemedButton("Submit.gif")
            'setup contact for insert
            AddressControl1.ShowMiddleInitial = True
            AddressControl1.ShowCompanyName = True
            AddressControl1.ShowPhoneNumber = True
            AddressControl1.ShowFaxNumber = True
            AddressControl1.ShowWebSiteURL = False

            valEmail.Text = ImageHelper.GetErrorIconTag()

            valWebSite.Text = ImageHelper.GetErrorIconTag()
        End If

        ' This runs on every request, including postbacks, so the current setting decides whether
        ' the form is shown.
        If WebAppSettings.AffiliateSignupAllowed = True Then
            pnlAffiliate.Visible = True
        Else
            pnlAffiliate.Visible = False
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("Affiliate_Intro.aspx")
    End Sub

    ''' <summary>
    ''' Checks run in this order: terms agreement, then page and address validation, then creation. The form
    ''' is swapped for the completion panel only when creation succeeds. A failed address validation
    ''' adds no message here.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()

        If chkAgree.Checked = True Then
            If Page.IsValid AndAlso AddressControl1.Validate = True Then
                If CreateAffiliate() = True Then
                    Me.pnlSignup.Visible = False
                    Me.pnlComplete.Visible = True
                End If
            End If
        Else
            msg.ShowWarning("You must agree to the Terms and Conditions to join the affiliate program.")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when CreateNew returns a value above zero. Any exception is shown on the
    ''' page and yields False.
    ''' </summary>
    Private Function CreateAffiliate() As Boolean
        Dim result As Boolean = False

        Dim nAffiliate As New Affiliate

        Try
            With nAffiliate

                ' Text fields are HTML-encoded before being stored. Unlike the other fields, the
                ' display name is not trimmed.
                .DisplayName = HttpUtility.HtmlEncode(Me.DisplayNameField.Text)
                .CommissionAmount = WebAppSettings.AffiliateCommission
                .ReferralDays = WebAppSettings.AffiliateReferralDays
                .CommissionType = WebAppSettings.AffiliateCommissionType
                .TaxID = HttpUtility.HtmlEncode(Me.TaxIDField.Text.Trim)
                .DriversLicenseNumber = HttpUtility.HtmlEncode(Me.DriversLicenseNumberField.Text.Trim)
                .WebSiteURL = HttpUtility.HtmlEncode(Me.WebSiteURLField.Text.Trim)

                .Address = AddressControl1.GetAsAddress

                If ContactServices.Affiliates.CreateNew(nAffiliate) > 0 Then
                    result = True
                    ' The ID is read from nAffiliate after CreateNew returns. Label text renders
                    ' as markup, so the link is encoded while the line break stays literal.
                    Me.lblAffiliateLink.Text = "Your Affiliate ID is: " & nAffiliate.ID & "<br>"
                    Me.lblAffiliateLink.Text &= "Your affiliate Link Is: " & Server.HtmlEncode(ContactServices.Affiliates.GetDefaultLink(.ID))

                Else 'Create new account failed.
                    msg.ShowError("Couldn't Create New Affiliate Account. Save Failed.")
                End If
            End With

        Catch ex As Exception
            msg.ShowException(ex)
            result = False
        End Try

        nAffiliate = Nothing

        Return result
    End Function

End Class
