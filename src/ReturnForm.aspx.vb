' Lets a customer send a return request for an order item to the store by email. On the first
' request, Page_Load fills the meta tags, stylesheet, title, submit image and validator icons,
' loads three policy texts into labels, and then SetVisibleForm shows the form only if the site
' allows return requests. On submit, btnSubmit_Click goes on only if the page validators pass and
' the terms box is checked. It then builds a plain-text body from every field and gives the
' message to the mail service. pnlForm and pnlResult act as a pair: only one of them is shown
' after a successful send, a failed send or an exception.
Imports TorriTra
Imports TorriTra.WebControls

Public Class ReturnForm
    Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' These designer fields are bound by ID to the controls of the same name in the page markup,
    ''' so renaming one means renaming the control too.
    ''' </summary>
    Protected WithEvents CSSTag1 As CSSTag
    Protected WithEvents MetaDescriptionControl As MetaTag
    Protected WithEvents MetaKeywordsControl As MetaTag
    Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblTrailThisPage As System.Web.UI.WebControls.Label
    Protected WithEvents OrderNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents OrderDateField As DropdownDate
    Protected WithEvents ShipToNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents NameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents EmailField As System.Web.UI.WebControls.TextBox
    Protected WithEvents PhoneNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents ShipToPostalCodeField As System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemNumberField As System.Web.UI.WebControls.TextBox
    Protected WithEvents ItemDescriptionField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstReason As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents lstReplacement As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents CommentsField As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkAgreeToTerms As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblIntroText As System.Web.UI.WebControls.Label
    Protected WithEvents lblPolicy As System.Web.UI.WebControls.Label
    Protected WithEvents pnlForm As System.Web.UI.WebControls.Panel
    Protected WithEvents lblResult As System.Web.UI.WebControls.Label
    Protected WithEvents pnlResult As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Page.IsValid in btnSubmit_Click depends on these seven validators, and their Text is
    ''' replaced with the error icon only on the first request.
    ''' </summary>
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator4 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator5 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator6 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator7 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary
    ''' <summary>
    ''' The page's message area; btnSubmit_Click clears it at the start of each submit, before
    ''' showing any new warning.
    ''' </summary>
    Protected WithEvents msg As WebPageMessage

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
    ''' All setup runs only on the first request. On postbacks the controls keep their content, so
    ''' the text set here must survive the round trip.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        If Not Page.IsPostBack Then

            MetaKeywordsControl.Content = IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = IXNOTRO.Core.WebAppSettings.MetaDescription

            Me.CSSTag1.StyleSheetURL = IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet()

            ' The date picker spans from 50 years before to 50 years after the current year, so
            ' with current year Y it offers Y-50 through Y+50 inclusive, 101 years.
            OrderDateField.SetYearRange(DateTime.Now.AddYears(-50).Year, DateTime.Now.AddYears(50).Year)

            Me.PageTitle = "Return Request Form"

            Me.lblTrailThisPage.Text = "Return Request Form"
            Me.btnSubmit.ImageUrl = IXNOTRO.Core.ImageHelper.GetThemedButton("Submit.Gif")

            ' lblResult gets its success text here while pnlResult is still hidden. It is not set
            ' again when the submit later shows that panel.
            Call LoadPolicies()
            Call SetVisibleForm()
            Me.RequiredFieldValidator1.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator2.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator3.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator4.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator5.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator6.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
            Me.RequiredFieldValidator7.Text = IXNOTRO.Core.ImageHelper.GetErrorIconTag()
        End If
    End Sub

    ''' <summary>
    ''' Always hides the result panel. The form panel's visibility follows ReturnFormAllowed, so
    ''' when returns are off, neither panel is shown.
    ''' </summary>
    Private Sub SetVisibleForm()
        pnlResult.Visible = False
        If IXNOTRO.Core.WebAppSettings.ReturnFormAllowed Then
            pnlForm.Visible = True
        Else
            pnlForm.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Each label gets the description text of one policy type: the intro, the return policy, and
    ''' the message shown after a successful request.
    ''' </summary>
    Private Sub LoadPolicies()
        lblIntroText.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.ReturnFormIntroDescription)
        lblPolicy.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.ReturnPolicy)
        lblResult.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.ReturnFormSuccessDescription)
    End Sub

    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSubmit.Click
        msg.Clear()
        ' If any validator fails, the handler returns before building mail, and the validators
        ' show their own markers.
        If Not Page.IsValid Then
            Exit Sub
        End If
        Try
            ' Agreement to the terms is checked here on the server rather than by a validator, so
            ' an unchecked box reaches the warning below.
            If chkAgreeToTerms.Checked Then
                ' EMAIL CUSTOMER SERVICE THE RETURN REQUEST
                Dim mMail As New System.Web.Mail.MailMessage()
                Dim sBody As New System.Text.StringBuilder()

                sBody.Append("Return Request")
                sBody.Append(Environment.NewLine)
                sBody.Append(Environment.NewLine)
                ' Each text field is trimmed, so leading or trailing spaces typed by the customer
                ' do not appear in the mail.
                sBody.Append("Order Number: " & OrderNumberField.Text.Trim())
                sBody.Append(Environment.NewLine)
                ' The date is written with the default ToString format of the server's culture.
                sBody.Append("Order Date: " & OrderDateField.SelectedDate.ToString())
                sBody.Append(Environment.NewLine)
                sBody.Append("Ship To Name: " & ShipToNameField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Name: " & NameField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Email: " & EmailField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Phone Number: " & PhoneNumberField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Ship To Postal Code: " & ShipToPostalCodeField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Item Number: " & ItemNumberField.Text.Trim())
                sBody.Append(Environment.NewLine)
                sBody.Append("Item Description: " & ItemDescriptionField.Text.Trim())
                sBody.Append(Environment.NewLine)
                ' SelectedValue gives an empty string when no option is chosen, so the line then
                ' ends right after the label.
                sBody.Append("Reason for Return: " & lstReason.SelectedValue())
                sBody.Append(Environment.NewLine)
                sBody.Append("Replacement?: " & lstReplacement.SelectedValue())
                sBody.Append(Environment.NewLine)
                sBody.Append("Comments: " & CommentsField.Text.Trim())
                sBody.Append(Environment.NewLine)
                ' This always shows True, because this branch runs only when the box is checked.
                sBody.Append("Agreed to Return Policy: " & chkAgreeToTerms.Checked.ToString())
                sBody.Append(Environment.NewLine)

                With mMail
                    .Subject = "Return Request For " & IXNOTRO.Core.WebAppSettings.SiteName
                    .BodyFormat = System.Web.Mail.MailFormat.Text
                    ' The sender address is the trimmed email the customer typed, the same value
                    ' written into the body.
                    .From = EmailField.Text.Trim()
                    ' The recipient comes from the site's ReturnFormEmail setting, not from
                    ' anything the customer enters.
                    .To = IXNOTRO.Core.WebAppSettings.ReturnFormEmail
                    .Body = sBody.ToString()
                End With
                ' The body has already been copied into mMail.Body as a string, so the builder is
                ' no longer needed.
                sBody = Nothing
                ' The panels below switch only when SendMail reports the message sent, so the
                ' confirmation never shows for a request that failed to send.
                If IXNOTRO.Core.MailServices.SendMail(mMail) Then
                    pnlForm.Visible = False
                    pnlResult.Visible = True
                Else
                    msg.ShowWarning("Your return request could not be sent. Please try again.")
                End If
            Else
                ' The form panel stays visible with the customer's entries, so they can tick the
                ' box and submit again.
                msg.ShowWarning("You must read and acknowledge the return policy")
            End If
        Catch ex As Exception
            ' Any exception while building or sending the mail brings back the form and hides the
            ' result. The customer then sees the same warning as for a failed send and can retry
            ' with their entries intact.
            pnlForm.Visible = True
            pnlResult.Visible = False
            msg.ShowWarning("Your return request could not be sent. Please try again.")
        End Try
    End Sub
End Class
