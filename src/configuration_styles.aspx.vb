Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
Imports System.Data.SqlClient

''' <summary>
''' Admin page for store styles. Only the permission checks and the meta tags are handled in this
''' file.
''' </summary>
Public Class configuration_styles
	Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents StyleGrid As System.Web.UI.WebControls.DataGrid
	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	'NOTE: The following procedure is required by the Web Form Designer
	'It can be modified using the Web Form Designer.  
	'Do not modify it using the code editor.
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
		SOLNOROStore.CheckThisPage(RolePermission.Admin)
		' Both permission checks run on every request, postbacks included.
		SOLNOROStore.CheckThisPage(RolePermission.Configuration)

		' Meta tags are filled only on the first request.
		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If
	End Sub

End Class
