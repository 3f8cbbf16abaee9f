''' <summary>
''' Login page that requires SSL, fills in meta tags, the stylesheet and the title on first load,
''' saves a ReturnURL request parameter in view state and prefills the user name from a cookie. When
''' either the login control or the new-user control raises LoginCompleted, the visitor is
''' redirected to the saved ReturnURL if IsLocalUrl accepts it, and to the orders page otherwise.
''' </summary>
Public Class login2
	Inherits BaseStorePage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
	Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
	Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink
	Protected WithEvents LoginControl1 As LoginControl
	Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
	Protected WithEvents NewUserControl1 As NewUserControl

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
		RequiresSSL = True
	End Sub

#End Region

	Public Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load

		If Page.IsPostBack = False Then

			'***MetaBinding
			MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

			CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet()
			TitleLabel.Text = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("Login")
			PageTitle = TorriTra.IXNOTRO.Core.Content.SiteTerms.GetTerm("Login")

			' The value is kept in view state because the later postback that completes the login
			' may not carry the original request parameter.
			If CStr(Request.Params("ReturnURL")) <> Nothing Then

				Me.ViewState("ReturnURL") = CStr(Request.Params("ReturnURL"))

			End If

			PopulateRememberedUsers()

		End If

	End Sub

	Private Sub RedirectOnComplete()
		If Not ViewState("ReturnURL") Is Nothing AndAlso IsLocalUrl(CType(ViewState("ReturnURL"), String)) Then
			Response.Redirect(CType(ViewState("ReturnURL"), String))
		Else
			Response.Redirect("myaccount_Orders.aspx")
		End If
	End Sub

	Private Function IsLocalUrl(ByVal url As String) As Boolean
		' Only relative URLs pass: empty input, any control or whitespace character, and a leading
		' //, /\ or \, which browsers may read as another host, all fail.
		If url Is Nothing OrElse url.Length = 0 Then Return False
		For Each ch As Char In url
			If Char.IsControl(ch) OrElse Char.IsWhiteSpace(ch) Then Return False
		Next
		If url.StartsWith("//") OrElse url.StartsWith("/\") OrElse url.StartsWith("\") Then Return False
		Dim pathEnd As Integer = url.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
		Dim colon As Integer = url.IndexOf(":"c)
		If colon >= 0 AndAlso (pathEnd < 0 OrElse colon < pathEnd) Then Return False
		Return True
	End Function

	Private Sub PopulateRememberedUsers()

		' The cookie value becomes the prefilled user name; with no cookie the field is left as it
		' is.
		Dim c As System.Web.HttpCookie = Request.Cookies(TorriTra.IXNOTRO.Core.WebAppSettings.UserCookieName)

		If c IsNot Nothing Then
			Me.LoginControl1.UserName = c.Value
		End If
		c = Nothing

	End Sub

	''' <summary>
	''' Both controls share this handler, so a new registration and an ordinary login redirect in
	''' the same way.
	''' </summary>
	Private Sub LoginControl1_LoginCompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoginControl1.LoginCompleted, NewUserControl1.LoginCompleted
		RedirectOnComplete()
	End Sub
End Class
