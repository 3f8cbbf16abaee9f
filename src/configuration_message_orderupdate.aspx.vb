' Admin page for editing the order update e-mail: its format, sender, subject, body, and its item
' and downloadable-item sections. On the first request it fills the form from WebAppSettings and
' from stored policy texts. btnSave_OnClick writes the same values back to those two stores, and
' btnCancel_OnClick returns to the message list. Permissions are checked on every request before
' anything else runs.
Imports TorriTra
Imports TorriTra.IXNOTRO.Core

Public Class configuration_messages_orderupdate
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents valPasswordEmail As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents valPasswordSubject As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents valPasswordMessage As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FormatField As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents FromField As System.Web.UI.WebControls.TextBox
    Protected WithEvents SubjectField As System.Web.UI.WebControls.TextBox
    Protected WithEvents Requiredfieldvalidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Requiredfieldvalidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
    Protected WithEvents ItemField As System.Web.UI.WebControls.TextBox
    Protected WithEvents DownloadField As System.Web.UI.WebControls.TextBox
    Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage
    Protected WithEvents BodyField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Page Load"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Two separate checks, each with a one-element role array: first CanViewAdminArea, then
        ' CanModifyEmailContent. ReDim gives the array a fresh single slot for the second check.
        Dim RequiredRoles(0) As IXNOTRO.Core.Security.RolePermission
        RequiredRoles(0) = IXNOTRO.Core.Security.RolePermission.CanViewAdminArea
        SOLNOROStore.CheckThisPage(RequiredRoles)
        ReDim RequiredRoles(0)
        RequiredRoles(0) = IXNOTRO.Core.Security.RolePermission.CanModifyEmailContent
        SOLNOROStore.CheckThisPage(RequiredRoles)

        Dim ex As Exception

        ' Meta tags are set only on the first request; postbacks leave them as they are.
        If Me.Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        'Put user code to initialize the page here
        If Not (Page.IsPostBack) Then
            Try

                ' Items(1) stands for HTML and Items(0) for plain text. Saving reads SelectedValue
                ' rather than the index, so each item's value must match its position here.
                If WebAppSettings.OrderUpdateInHTML Then
                    FormatField.ClearSelection()
                    FormatField.Items(1).Selected = True
                Else
                    FormatField.ClearSelection()
                    FormatField.Items(0).Selected = True
                End If

                ' Body, items section and download section are stored as policy descriptions keyed
                ' by policy type, while sender and subject are settings.
                BodyField.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage)
                FromField.Text = WebAppSettings.OrderUpdateFrom
                SubjectField.Text = WebAppSettings.OrderUpdateSubject
                ItemField.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage_ItemsSection)
                DownloadField.Text = IXNOTRO.Core.ContentServices.Policies.GetDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage_DownloadableItemSection)

            Catch ex
                msg.ShowException(ex)
            End Try
        End If
    End Sub

#End Region

#Region "Controls"

    Public Sub btnCancel_OnClick(ByVal Sender As System.Object, ByVal E As System.Web.UI.ImageClickEventArgs)
        ' Passing True ends the current response right after the redirect.
        Response.Redirect("content_messages.aspx", True)
    End Sub

    Public Sub btnSave_OnClick(ByVal Sender As System.Object, ByVal E As System.Web.UI.ImageClickEventArgs)
        Dim ex As Exception
        ' Clears any earlier message so only this save's result shows.
        msg.Clear()
        ' Nothing is saved unless every validator on the page passes.
        If Me.Page.IsValid Then
            Try
                ' SelectedValue is converted to Boolean, so the item values must be text such as
                ' "True" or "False". Any other value throws here, before anything is written, and
                ' is shown below.
                WebAppSettings.OrderUpdateInHTML = CType(FormatField.SelectedValue, Boolean)

                ' Updates run one by one with no rollback. If a later one fails, the earlier ones
                ' stay saved and the exception is shown.
                IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage, BodyField.Text)
                WebAppSettings.OrderUpdateFrom = FromField.Text
                WebAppSettings.OrderUpdateSubject = SubjectField.Text
                IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage_ItemsSection, ItemField.Text)
                IXNOTRO.Core.ContentServices.Policies.UpdateDescriptionOnlyByType(IXNOTRO.Core.Content.PolicyTypes.OrderUpdateEmailMessage_DownloadableItemSection, DownloadField.Text)

                msg.ShowOK("Changes Saved")
            Catch ex
                msg.ShowException(ex)
            End Try
        End If
    End Sub


#End Region

End Class
