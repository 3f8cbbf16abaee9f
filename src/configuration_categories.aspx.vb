' Lets an administrator view and edit store-wide display settings for categories, search results,
' pagers, menu tabs and new-product badges. On the first request Page_Load copies each
' WebAppSettings value into its matching control. On later postbacks the controls keep what the
' user typed. btnSave_Click writes every control back to WebAppSettings in a fixed order and
' reports success or the exception through msg. btnCancel_Click leaves without saving by
' redirecting to the display configuration page.
Option Strict On
Option Explicit On

Imports TorriTra.IXNOTRO.Core

Public Class configuration_categories
	Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
	Protected WithEvents chkShowSubCategoriesWithProducts As System.Web.UI.WebControls.CheckBox
	Protected WithEvents chkMainMenuShowCategories As System.Web.UI.WebControls.CheckBox
	Protected WithEvents PagerPrefix As System.Web.UI.WebControls.TextBox
	Protected WithEvents PagerSpacer As System.Web.UI.WebControls.TextBox
	Protected WithEvents PagerSuffix As System.Web.UI.WebControls.TextBox
	Protected WithEvents PagerNext As System.Web.UI.WebControls.TextBox
	Protected WithEvents PagerLast As System.Web.UI.WebControls.TextBox
	Protected WithEvents chkPagerShowNextLast As System.Web.UI.WebControls.CheckBox
	Protected WithEvents SearchResultsStyle As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents SearchResultsRowsField As System.Web.UI.WebControls.TextBox
	Protected WithEvents SearchResultsColumnsField As System.Web.UI.WebControls.TextBox
	Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton
	Protected WithEvents MenuMaxTabsField As System.Web.UI.WebControls.TextBox
	Protected WithEvents NewProductBadgeDaysField As System.Web.UI.WebControls.TextBox
	Protected WithEvents chkNewProductBadgeAllowed As System.Web.UI.WebControls.CheckBox
	Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
	Protected WithEvents chkShowHomeLinkInCategoryTree As System.Web.UI.WebControls.CheckBox

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'
		' CODEGEN: This call is required by the ASP.NET Web Form Designer.
		'
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both permission checks run on every load, postbacks included, before any setting is read
		' into the controls or saved from them.
		SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CanEditStoreSettings)

		'Meta Data SEO
		SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CanEditProductSEOdata)
		' The meta tag contents are loaded from settings once, on the first request only.
		If Not Page.IsPostBack Then
			MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = WebAppSettings.MetaDescription
		End If

		' Load runs before the click handlers, so filling the controls only when this is not a
		' postback keeps the user's entries from being reset to stored values before btnSave_Click
		' reads them.
		If Not Page.IsPostBack Then
			Try
				chkShowSubCategoriesWithProducts.Checked = WebAppSettings.ShowSubCategoriesWithProducts
				chkShowHomeLinkInCategoryTree.Checked = WebAppSettings.ShowHomeLinkInCategoryTree
				' The stored enum is converted to its integer and then to text so it matches the
				' list item values; for example, a style whose value is 2 selects the item with
				' value "2".
				SearchResultsStyle.SelectByValue(CStr(CInt(WebAppSettings.SearchResultsDisplayStyle)))
				SearchResultsColumnsField.Text = CStr(WebAppSettings.SearchResultsColumns)
				SearchResultsRowsField.Text = CStr(WebAppSettings.SearchResultsRows)
				chkMainMenuShowCategories.Checked = WebAppSettings.MainMenuShowCategories
				PagerPrefix.Text = WebAppSettings.PagerPrefix
				PagerSpacer.Text = WebAppSettings.PagerSpacer
				PagerSuffix.Text = WebAppSettings.PagerSuffix
				PagerLast.Text = WebAppSettings.PagerLast
				PagerNext.Text = WebAppSettings.PagerNext
				chkPagerShowNextLast.Checked = WebAppSettings.PagerShowNextLast

				MenuMaxTabsField.Text = CStr(WebAppSettings.MenuMaxTabs)

				'NewProductBadge:
				NewProductBadgeDaysField.Text = CStr(WebAppSettings.NewProductBadgeDays)
				chkNewProductBadgeAllowed.Checked = WebAppSettings.NewProductBadgeAllowed

			Catch ex As Exception
				' A failure while loading is shown on the page and logged instead of ending the
				' request, and controls filled before the failing line keep their values.
				msg.ShowException(ex)
				TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
			End Try
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		' Redirecting discards whatever was typed, because nothing is written to WebAppSettings on
		' this path.
		Response.Redirect("configuration_display.aspx")
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
		' Clearing first keeps an earlier message from staying beside the new result.
		msg.Clear()
		Try
			WebAppSettings.ShowSubCategoriesWithProducts = chkShowSubCategoriesWithProducts.Checked
			WebAppSettings.ShowHomeLinkInCategoryTree = chkShowHomeLinkInCategoryTree.Checked
			' This reverses the load step: the selected text value is parsed to an integer and
			' cast back to the display-type enum.
			WebAppSettings.SearchResultsDisplayStyle = CType(CInt(SearchResultsStyle.SelectedValue), TorriTra.IXNOTRO.Core.Catalog.CategoryDisplayType)
			' CInt accepts trimmed text such as " 3 " as 3, while text that is not a number throws
			' and is handled by the Catch.
			WebAppSettings.SearchResultsColumns = CInt(SearchResultsColumnsField.Text.Trim)
			WebAppSettings.SearchResultsRows = CInt(SearchResultsRowsField.Text.Trim)
			WebAppSettings.MainMenuShowCategories = chkMainMenuShowCategories.Checked
			WebAppSettings.PagerPrefix = (PagerPrefix.Text.Trim)
			WebAppSettings.PagerSpacer = (PagerSpacer.Text.Trim)
			WebAppSettings.PagerSuffix = (PagerSuffix.Text.Trim)
			WebAppSettings.PagerNext = (PagerNext.Text.Trim)
			WebAppSettings.PagerLast = (PagerLast.Text.Trim)
			WebAppSettings.PagerShowNextLast = chkPagerShowNextLast.Checked

			' Text that is not a whole number throws here. Settings are assigned one at a time, so
			' the ones above this line are already changed when the error is shown.
			WebAppSettings.MenuMaxTabs = Integer.Parse(MenuMaxTabsField.Text)

			'NewProductBadge:
			WebAppSettings.NewProductBadgeAllowed = chkNewProductBadgeAllowed.Checked
			WebAppSettings.NewProductBadgeDays = Integer.Parse(NewProductBadgeDaysField.Text)

			' This line is reached only when every assignment above succeeded.
			msg.ShowOK("Changes Saved")
		Catch ex As Exception
			msg.ShowException(ex)
			TorriTra.IXNOTRO.Core.EventLog.LogEvent(ex)
		End Try
	End Sub

End Class
