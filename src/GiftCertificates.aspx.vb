#Region " Imports "
Imports System

Imports TorriTra.UI
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
#End Region

Partial Class Reports_GiftCertificates
  Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

#End Region

#Region " Private Event Handlers "
  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub
  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Both permission checks run before any content is set, so a user needs the Reports and the
    ' GiftCertificates rights together.
    SOLNOROStore.CheckThisPage(RolePermission.Reports)
    SOLNOROStore.CheckThisPage(RolePermission.GiftCertificates)
    ' Meta tags are filled only on the first request, not on postbacks.
    If Not Page.IsPostBack Then
      MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
      MetaDescriptionControl.Content = WebAppSettings.MetaDescription
    End If


    If Not Page.IsPostBack Then FillList()
  End Sub

#End Region

#Region " Public Methods "
  ''' <summary>
  ''' Only posts a not-implemented warning; dgList is never bound.
  ''' </summary>
  Public Sub FillList()
    msg.Clear()
    Try
      msg.ShowWarning("This report is not implemented yet!")
    Catch ex As Exception
      msg.ShowException(ex)
    End Try

  End Sub

#End Region

End Class
