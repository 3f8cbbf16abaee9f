Imports TorriTra.IXNOTRO.Core

''' <summary>
''' Card security code help page. It inherits Page directly, so only the personalized stylesheet is
''' set here.
''' </summary>
Public Class cvv
	Inherits System.Web.UI.Page
	Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included.
        CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet
    End Sub

End Class
