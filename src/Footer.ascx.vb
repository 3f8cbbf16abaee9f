Imports TorriTra.IXNOTRO.Core

Public MustInherit Class Footer
	Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Protected WithEvents PoweredBy As System.Web.UI.WebControls.Label
	Protected WithEvents linkMyAccount As System.Web.UI.WebControls.HyperLink
	Protected WithEvents linkHome As System.Web.UI.WebControls.HyperLink
	Protected WithEvents lblCopyright As System.Web.UI.WebControls.Label
	Protected WithEvents linkPrivacy As System.Web.UI.WebControls.HyperLink
	Protected WithEvents linkCustomerService As System.Web.UI.WebControls.HyperLink
	Protected WithEvents CustomPagesPlaceHolder As System.Web.UI.WebControls.PlaceHolder
	Protected WithEvents PageTimerControl1 As TorriTra.WebControls.PageTimerControl
	Protected WithEvents linkCart As System.Web.UI.WebControls.HyperLink

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' URLs are joined by plain concatenation, so the root must end with a separator; a root of
		' "/shop/" gives "/shop/cart.aspx".
		linkHome.NavigateUrl = WebAppSettings.SiteStandardRoot
		linkCart.NavigateUrl = WebAppSettings.SiteStandardRoot & "cart.aspx"
		linkMyAccount.NavigateUrl = WebAppSettings.SiteStandardRoot & "myaccount_orders.aspx"
		linkCustomerService.NavigateUrl = WebAppSettings.SiteStandardRoot & "Contact.aspx"
		linkPrivacy.NavigateUrl = WebAppSettings.SiteStandardRoot & "Privacy.aspx"
		lblCopyright.Text = "&copy; " & WebAppSettings.Copyright

		' Custom page links are created in code and are not rebuilt by the framework, so they are
		' added on every load, postbacks included; each extra call appends another set.
		PopulateCustomPages()
		PopulatePoweredBy()


		If Not Page.IsPostBack Then
			linkHome.Text = Content.SiteTerms.GetTerm("Home")
			linkCart.Text = Content.SiteTerms.GetTerm("ShoppingCart")
			linkCustomerService.Text = Content.SiteTerms.GetTerm("CustomerService")
			linkMyAccount.Text = Content.SiteTerms.GetTerm("MyAccount")
			linkPrivacy.Text = Content.SiteTerms.GetTerm("PrivacyPolicy")

		End If

	End Sub


	Public Sub PopulateCustomPages()

		Dim objCustomPage As New Content.CustomPage
		Dim dt As DataTable
		dt = objCustomPage.GetAllToDataTable


		If Not dt Is Nothing Then
			Dim i As Integer
			For i = 0 To dt.Rows.Count - 1
				' Only rows whose ShowInBottomMenu equals 1 produce a link, and each link is
				' followed by a spacer of three non-breaking spaces.
				If dt.Rows(i).Item("ShowInBottomMenu") = 1 Then
					Dim hlnkOptionMenuItem As New System.Web.UI.WebControls.HyperLink
					Dim ltrlSpace As New System.Web.UI.WebControls.Literal
					ltrlSpace.Text = "&nbsp;&nbsp;&nbsp;"
					' The row id goes into the query string, so id 7 links to the root followed by
					' "custom.aspx?id=7".
					hlnkOptionMenuItem.NavigateUrl = WebAppSettings.SiteStandardRoot & "custom.aspx?id=" & dt.Rows(i).Item("id")
					hlnkOptionMenuItem.Text = dt.Rows(i).Item("MenuName")
					hlnkOptionMenuItem.ToolTip = dt.Rows(i).Item("MenuName")
					CustomPagesPlaceHolder.Controls.Add(hlnkOptionMenuItem)
					CustomPagesPlaceHolder.Controls.Add(ltrlSpace)
					hlnkOptionMenuItem = Nothing
					ltrlSpace = Nothing
				End If
			Next
		End If
	End Sub

	Public Sub PopulatePoweredBy()

		' When the setting is off nothing is written and the label keeps its markup text.
		If WebAppSettings.ShowPoweredBy = True Then

			Dim strAffiliateID As String = WebAppSettings.PoweredByAffiliateID
			' A non-blank affiliate id picks the affiliate link, with the id appended untrimmed.
			If strAffiliateID.Trim.Length > 0 Then
				PoweredBy.Text = "<a href=""http://www.vendor.example/store/affiliatetohome.aspx?id=" & strAffiliateID & """ target=""_blank"">"
			Else
				PoweredBy.Text = "<a href=""http://www.vendor.example"" target=""_blank"">"
			End If
			' The badge image uses the same scheme as the request so secure pages do not load
			' insecure content.
			If Request.IsSecureConnection = True Then
				PoweredBy.Text &= "<img src=""https://www.vendor.example/affiliates/images/PoweredBy120x34.gif"" border=""0"" alt=""Powered By Storefront""></a>"
			Else
				PoweredBy.Text &= "<img src=""http://www.vendor.example/affiliates/images/PoweredBy120x34.gif"" border=""0"" alt=""Powered By Storefront""></a>"
			End If
		End If
	End Sub


End Class
