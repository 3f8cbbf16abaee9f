' Admin page that edits three policy texts, selected by the types DefaultReturn,
' DefaultReturnPolicy and DefaultReturnForm. First load reads each text by its policy type into
' its own field. Save writes each field back to the same type, and Cancel goes to the admin home
' page. Errors from loading or saving are shown through msg instead of propagating.
Imports TorriTra.IXNOTRO.Core
Imports System.Data.SqlClient


Partial Class content_returns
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
        ' Both permission checks run before any policy text is loaded or saved.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageContent_Returns)

        If Not Page.IsPostBack Then
            'setup the meta tags
            Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            Try
                ' The three reads share one Try, so if one throws, the fields after it stay
                ' unfilled and only that exception is shown.
                ReturnFormIntroField.Text = ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.DefaultReturn)
                ReturnFormPolicyField.Text = ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.DefaultReturnPolicy)
                ReturnFormCompleteField.Text = ContentServices.Policies.GetDescriptionOnlyByType(Content.PolicyTypes.DefaultReturnForm)

            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        Response.Redirect("admindefault.aspx")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        Me.msg.Clear()
        ' Nothing is saved when any validator on the page fails.
        If Me.Page.IsValid Then
            Try
                ' The updates run one after another; if one throws, those before it are already
                ' written and Changes Saved is not shown.
                ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.DefaultReturn, Me.ReturnFormIntroField.Text)
                ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.DefaultReturnPolicy, Me.ReturnFormPolicyField.Text)
                ContentServices.Policies.UpdateDescriptionOnlyByType(Content.PolicyTypes.DefaultReturnForm, Me.ReturnFormCompleteField.Text)
                Me.msg.ShowOK("Changes Saved")
            Catch ex As Exception
                msg.ShowException(ex)
            End Try
        End If

    End Sub


End Class
