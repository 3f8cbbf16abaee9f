#Region "Usings"
Imports System.Xml
Imports TorriTra.IXNOTRO.Core

#End Region

Public Class Products_Inventory
  Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <DebuggerStepThrough()> _
  Private Sub InitializeComponent()

  End Sub

  Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
  Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
  Protected WithEvents btnExport As System.Web.UI.WebControls.ImageButton
  Protected WithEvents btnImport As System.Web.UI.WebControls.ImageButton
  Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
  Protected WithEvents xmlField As System.Web.UI.WebControls.TextBox

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

#End Region

#Region " Page Events "

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'Security Check - Ensure User has required permissions to use this page
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanManageSettings})
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanViewProducts})
    If Not Page.IsPostBack Then
      MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
      MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Export overwrites the text box, so the same box can be edited and sent back through Import.
  ''' </summary>
  Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnExport.Click
    msg.Clear()
    Try
      xmlField.Text = DataTransferServices.InventoryXML.ExportInventoryXML()
      msg.ShowOK("Inventory XML Generated")
    Catch ex As Exception
      msg.ShowException(ex)
    End Try
  End Sub

  Private Sub btnImport_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnImport.Click
    msg.Clear()
    Try
      ' A box holding only whitespace counts as empty, so no import is attempted.
      If xmlField.Text.Trim.Length < 1 Then
        msg.ShowWarning("You must enter XML into the text box to import inventory.")
        Exit Sub
      End If
      ' A False result is a failure without an exception, and exceptions are shown separately
      ' below.
      If DataTransferServices.InventoryXML.ImportInventoryXML(xmlField.Text) Then
        msg.ShowOK("Import complete")
      Else
        msg.ShowWarning("Import Failed")
      End If
    Catch ex As Exception
      msg.ShowException(ex)
    End Try
  End Sub

End Class
