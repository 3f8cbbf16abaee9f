''' <summary>
''' Hosts the configuration editor for one credit card processor plugin, chosen by the ComponentID
''' request value. On first load it builds the plugin search folder under the application root and
''' stores it, with the requested ID, in ViewState so postbacks reuse both. On every load LoadEditor
''' fetches the plugin from that folder, shows its name, author and file version details, and lets
''' the plugin configure itself and supply an editor control. The editor's saved and canceled events
''' both redirect back to the payment methods listing.
''' </summary>
Public Class configuration_payment_methods_editccprocessor
  Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

  'This call is required by the Web Form Designer.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()

  End Sub

  Protected WithEvents lblName As System.Web.UI.WebControls.Label
  Protected WithEvents EditorPlaceHolder As System.Web.UI.WebControls.PlaceHolder
  Protected WithEvents lblAuthor As System.Web.UI.WebControls.Label
  Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
  Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
  Protected WithEvents lblVersion As System.Web.UI.WebControls.Label
  Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

  'NOTE: The following placeholder declaration is required by the Web Form Designer.
  'Do not delete or move it.
  Private designerPlaceholderDeclaration As System.Object

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: This method call is required by the ASP.NET Web Form Designer
    'Do not modify it using the code editor.
    InitializeComponent()
  End Sub

#End Region

#Region " Page Events "

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '   security check 
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CanManageSettings})
    TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CCProcessingCanView})
    If Not Page.IsPostBack Then
      MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
      MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
      ' A trailing backslash is added first, so a root of C:\site becomes
      ' C:\site\plugins\payment\CCProcessors\ rather than C:\siteplugins\...
      Dim path As String = Request.PhysicalApplicationPath
      If Not path.EndsWith("\") Then
        path &= "\"
      End If
      path &= "plugins\payment\CCProcessors\"
      ' Set only on the first request; GetComponent and the version lookup read it back from
      ' ViewState on every later postback.
      Me.ViewState("SearchPath") = path
    End If
    msg.Clear()
    If Not Page.IsPostBack Then
      Dim id As String = Request.Item("ComponentID")
      ' A missing ID only shows an error; the Nothing value is still stored and LoadEditor still
      ' runs with it.
      If id Is Nothing Then
        msg.ShowError("No component ID was selected.")
      End If
      Me.ViewState("ComponentID") = id
    End If
    ' Runs on postbacks too, because the dynamically added editor must be re-created on each
    ' request for its SettingsSaved and SettingsCanceled events to fire.
    LoadEditor()
  End Sub

#End Region

#Region " Helper Methods "

  Sub LoadEditor()
    Dim c As TorriTra.IXNOTRO.Interfaces.TorriTraPlugin = GetComponent(CType(Me.ViewState("ComponentID"), String))
    If c Is Nothing Then
      msg.ShowError("Component could not be loaded. Please make sure the component is installed in the plugins folder.")
    Else
      lblName.Text = c.DisplayName
      lblAuthor.Text = c.Author

      ' The file inspected is the search folder joined with the plugin's own assembly file name.
      Dim fVersion As System.Diagnostics.FileVersionInfo = TorriTra.IXNOTRO.Core.DiagnosticServices.GetAssemblyVersionInfo(CStr(Me.ViewState("SearchPath") & c.AssemblyFileName))

      If Not fVersion Is Nothing Then
        lblVersion.Text = fVersion.ProductVersion & "<br>"
        lblVersion.Text &= fVersion.ProductName & "<br>"
        lblVersion.Text &= fVersion.CompanyName & "<br>"
        lblVersion.Text &= fVersion.LegalCopyright
      End If
      fVersion = Nothing

      Dim config As New TorriTra.IXNOTRO.Core.ComponentConfigurationProvider
      ' The plugin receives the page and a fresh configuration provider; a False result means no
      ' editor is added.
      Dim support As Boolean = c.Configure(Me.Page, config)

      If support Then
        EditorPlaceHolder.Controls.Add(c.Editor)
        ' The editor must be the only control here and must implement ITorriTraPluginEditor, or
        ' this cast fails.
        If EditorPlaceHolder.Controls.Count > 0 Then
          'Connect the events to get back the settings:
          AddHandler CType(EditorPlaceHolder.Controls(0), TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor).SettingsSaved, AddressOf Editor_Click
          AddHandler CType(EditorPlaceHolder.Controls(0), TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor).SettingsCanceled, AddressOf Editor_Click
          ' Filled only on the first request, so on postbacks the editor keeps the values the user
          ' posted instead of being refilled.
          If Not Page.IsPostBack Then
            If CType(EditorPlaceHolder.Controls(0), TorriTra.IXNOTRO.Interfaces.ITorriTraPluginEditor).Populate = False Then
              msg.ShowError("Failed to populate editor!")
            End If
          End If

        End If
      Else
        msg.ShowError("Component Configuration Failed!")
      End If
    End If
  End Sub

  Private Function GetComponent(ByVal id As String) As TorriTra.IXNOTRO.Interfaces.TorriTraPlugin
    Return TorriTra.IXNOTRO.Core.PlugInLoader.GetTorriTraPlugin(CType(Me.ViewState("SearchPath"), String), id)
  End Function

  ''' <summary>
  ''' Handles both save and cancel, so either outcome leaves this page for the listing.
  ''' </summary>
  Public Sub Editor_Click(ByVal sender As Object, ByVal e As EventArgs)
    'Return to the editor listing:
    Response.Redirect("configuration_payment_methods.aspx")
  End Sub

#End Region

End Class
