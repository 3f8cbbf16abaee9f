Imports TorriTra.IXNOTRO.Core

''' <summary>
'''		Summary of NewUserControl.
''' </summary>

Partial Class NewUserControl
	Inherits System.Web.UI.UserControl
	
	
	''' <summary>
	''' Raised after the account is created, so the host page can move on.
	''' </summary>
	Public Event LoginCompleted(ByVal sender As Object, ByVal e As EventArgs)

	'##############################################################################################################
	' PAGE LOAD
	'##############################################################################################################
	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'
		' CODEGEN: This call is required by the ASP.NET Web Form Designer.
		'
		InitializeComponent()
	End Sub
	
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Label and validator text are set only on the first request, so view state must carry
		' them across postbacks.
		If Not Page.IsPostBack Then
			'This is the first time here, set the text from the SiteTerms
			lblUsername.Text = Content.SiteTerms.GetTerm("Username")
			lblPassword.Text = Content.SiteTerms.GetTerm("NewPassword")
			lblConfirmPassword.Text = Content.SiteTerms.GetTerm("ConfirmPassword")
			btnDoLogin.ImageUrl = ImageHelper.GetThemedButton("CreateAccount.gif")
			val2password.Text = ImageHelper.GetErrorIconTag
			val2Username.Text = ImageHelper.GetErrorIconTag
			valComparePassword.Text = ImageHelper.GetErrorIconTag
			valConfirmPassword.Text = ImageHelper.GetErrorIconTag
			valFirstName.Text = ImageHelper.GetErrorIconTag
			valLastName.Text = ImageHelper.GetErrorIconTag
			valPassword.Text = ImageHelper.GetErrorIconTag
			valUsername.Text = ImageHelper.GetErrorIconTag
		End If
	End Sub
	
#Region " Web Form Designer Generated Code "

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object
	
	'NOTE: The following procedure is required by the Web Form Designer
	'It can be modified using the Web Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>Private Sub InitializeComponent()

	End Sub
	
#End Region
	
	Private Sub btnDoLogin_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDoLogin.Click
		' Clear any message from the last attempt, since the label keeps its text across
		' postbacks.
		lblErrorMessage.Text = ""
		
		If ValidateControls Then
			Dim newUser As Membership.UserAccount = New Membership.UserAccount
			Try
				' The username goes in both the first and third arguments, so both always hold the
				' same text. First and last names are HTML-encoded before saving, so "Tom & Jo" is
				' stored as "Tom &amp; Jo".
				newUser = MembershipServices.CreateUser(inUsername.Text, inPassword.Text, inUsername.Text, System.Web.HttpUtility.HtmlEncode(inFirstName.Text), System.Web.HttpUtility.HtmlEncode(inLastName.Text))
				' The shopper is signed in only when the returned account's username equals the
				' typed one. LoginCompleted is raised either way, but never when CreateUser
				' throws.
				If newUser.UserName = inUsername.Text Then
					Session("AuthenticatedUser") = newUser
				End If
				newUser = Nothing
				RaiseEvent LoginCompleted(Me, System.EventArgs.Empty)
			Catch membershipEx As Membership.BVMembershipUserException
				Select Case membershipEx.Status
					Case Membership.CreateUserStatus.DuplicateUserName
						lblErrorMessage.Text = String.Concat("A user with username=", System.Web.HttpUtility.HtmlEncode(inUsername.Text), " already exists. Please select a new username.")
						Exit Select
					Case Membership.CreateUserStatus.InvalidPassword
						'Hopefully this actually will not happen for this control by requiring a non-blank password
						lblErrorMessage.Text = "The password you selected is not valid. Please select another password"
						Exit Select
					Case Membership.CreateUserStatus.MissingRequiredField
						lblErrorMessage.Text = membershipEx.Message
						Exit Select
					Case Membership.CreateUserStatus.InvalidEmail
						lblErrorMessage.Text = membershipEx.Message
						Exit Select
					Case Membership.CreateUserStatus.InvalidData
						lblErrorMessage.Text = membershipEx.Message
						Exit Select
				End Select
			Catch saveEx As Exceptions.GarbeTorSaveException
				lblErrorMessage.Text = saveEx.Message
			Catch ex As Exception
				lblErrorMessage.Text = ex.Message
			End Try
		End If
	End Sub
	
	''' <summary>
	''' Every validator runs, with no early exit, so all failing fields are marked in one pass.
	''' Returns False if any one of them fails.
	''' </summary>
	Private Function ValidateControls() As Boolean
		'Run the builtin validation controls
		valUsername.Validate()
		val2Username.Validate()
		valPassword.Validate()
		val2password.Validate()
		valComparePassword.Validate()
		valConfirmPassword.Validate()
		valFirstName.Validate()
		valLastName.Validate()
		
		'Force display of errors.
		Dim ok As Boolean = True
		
		' Reset every field to the normal style first, so a field fixed since the last postback
		' loses its error style.
		inUsername.CssClass = "FormInput"
		inPassword.CssClass = "FormInput"
		inPassword2.CssClass = "FormInput"
		inFirstName.CssClass = "FormInput"
		inLastName.CssClass = "FormInput"
		
		If Not valUsername.IsValid Then
			ok = False
			inUsername.CssClass = "FormInputError"
		End If
		If Not val2Username.IsValid Then
			ok = False
			inUsername.CssClass = "FormInputError"
		End If
		If Not valPassword.IsValid Then
			ok = False
			inPassword.CssClass = "FormInputError"
		End If
		If Not val2password.IsValid Then
			ok = False
			inPassword.CssClass = "FormInputError"
		End If
		If Not valComparePassword.IsValid Then
			ok = False
			inPassword2.CssClass = "FormInputError"
		End If
		If Not valConfirmPassword.IsValid Then
			ok = False
			inPassword2.CssClass = "FormInputError"
		End If
		
		If Not valFirstName.IsValid Then
			ok = False
			inFirstName.CssClass = "FormInputError"
		End If
		If Not valLastName.IsValid Then
			ok = False
			inLastName.CssClass = "FormInputError"
		End If
		
		Return ok
	End Function
	
End Class
