' Code-behind for an admin page that finds catalog products by keyword, product type, category,
' vendor or manufacturer, filters them by inventory status and lets the user add to, remove from
' or set each product's stock count. Page_Load, LoadLastSearch, DoSearch and SetSearchType share
' the search state through Session keys prefixed "InventoryPicker". DoSearch writes those keys
' after every search, and LoadLastSearch reads them back on first load and after a submit, so the
' last search survives navigation. Category browsing works differently: a repeater of link buttons
' stores the chosen category id in Session and then runs a category search.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.Utilities
Imports TorriTra.WebControls

Public Class products_inventory2
	Inherits System.Web.UI.Page

	Protected WithEvents MetaDescriptionControl As Global.TorriTra.WebControls.MetaTag
	Protected WithEvents MetaKeywordsControl As Global.TorriTra.WebControls.MetaTag
	Protected WithEvents msg As Global.TorriTra.WebControls.WebPageMessage
	''' <summary>
	''' Its selected value ("Keyword", "Type", "Category", "Vendor" or "Manufacturer") decides which
	''' input is shown and which branch DoSearch takes.
	''' </summary>
	Protected WithEvents SearchTypeField As Global.TorriTra.WebControls.SelectDropDownList
	Protected WithEvents KeywordField As Global.System.Web.UI.WebControls.TextBox
	Protected WithEvents ProductTypeField As Global.TorriTra.WebControls.SelectDropDownList
	Protected WithEvents VendorField As Global.TorriTra.WebControls.SelectDropDownList
	Protected WithEvents ManufacturerField As Global.TorriTra.WebControls.SelectDropDownList
	Protected WithEvents btnFind As Global.System.Web.UI.WebControls.ImageButton
	Protected WithEvents CurrentCategory As Global.System.Web.UI.WebControls.Label
	Protected WithEvents CategoryRepeater As Global.System.Web.UI.WebControls.Repeater
	Protected WithEvents dgProducts As Global.System.Web.UI.WebControls.DataGrid
	Protected WithEvents RowCategoryGrid As Global.System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.ImageButton
	Protected WithEvents btnCancel As Global.System.Web.UI.WebControls.ImageButton
	Protected WithEvents SearchFilterField As Global.TorriTra.WebControls.SelectDropDownList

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
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.ProductInventory)
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(RolePermission.RowLevel)
		' Meta tags and the restored search are set up only on the first request. Postbacks rely
		' on view state and on the event handlers instead.
		If Not Page.IsPostBack Then
			Me.MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
			Me.MetaDescriptionControl.Content = WebAppSettings.MetaDescription
			LoadLastSearch()
		End If
		' The category repeater is rebuilt on every request, postbacks included. Its link buttons
		' get their Click handler during data binding, and that handler is not kept between
		' requests. Without this rebuild during Load, a click on a category would raise no
		' SelectCategory_Click.
		If SearchTypeField.SelectedValue = "Category" Then
			Me.RowCategoryGrid.Visible = True
			LoadCategoryTree()
		Else
			Me.RowCategoryGrid.Visible = False
		End If
	End Sub

	''' <summary>
	''' Restores the previous search from Session and runs it again. It does nothing when no search
	''' type has been stored yet. The stored filter value must convert to an integer, because CInt
	''' is applied to the filter list's selected value.
	''' </summary>
	Public Sub LoadLastSearch()
		If Not Me.Session("InventoryPickerSearchType") Is Nothing Then
			' The search type and filter lists are selected before SetSearchType runs.
			' SetSearchType reloads the type, vendor and manufacturer lists, so those values are
			' restored only after it has run.
			SearchTypeField.SelectByValue(CType(Me.Session("InventoryPickerSearchType"), String))
			SearchFilterField.SelectByValue(CType(Me.Session("InventoryPickerSearchFilter"), String))
			Select Case Me.Session("InventoryPickerSearchType")
				Case "Keyword"
					SetSearchType("Keyword")
					If Not Me.Session("InventoryPickerKeyword") Is Nothing Then
						KeywordField.Text = CType(Me.Session("InventoryPickerKeyword"), String)
					End If
					DoSearch("Keyword", CInt(SearchFilterField.SelectedValue))
				Case "Type"
					SetSearchType("Type")
					If Not Me.Session("InventoryPickerType") Is Nothing Then
						ProductTypeField.SelectByValue(CType(Me.Session("InventoryPickerType"), String))
					End If
					DoSearch("Type", CInt(SearchFilterField.SelectedValue))
				Case "Category"
					SetSearchType("Category")
					DoSearch("Category", CInt(SearchFilterField.SelectedValue))
				Case "Vendor"
					SetSearchType("Vendor")
					If Not Me.Session("InventoryPickerVendor") Is Nothing Then
						VendorField.SelectByValue(CType(Me.Session("InventoryPickerVendor"), String))
					End If
					DoSearch("Vendor", CInt(SearchFilterField.SelectedValue))
				Case "Manufacturer"
					SetSearchType("Manufacturer")
					If Not Me.Session("InventoryPickerManufacturer") Is Nothing Then
						ManufacturerField.SelectByValue(CType(Me.Session("InventoryPickerManufacturer"), String))
					End If
					DoSearch("Manufacturer", CInt(SearchFilterField.SelectedValue))
			End Select

		End If
	End Sub

	''' <summary>
	''' Each Load* method rebinds its drop-down list from the catalog service, using the "id" column
	''' as the value that DoSearch later converts with CInt.
	''' </summary>
	Private Sub LoadProductTypes()
		ProductTypeField.DataSource = TorriTra.IXNOTRO.Core.catalogservices.ProductTypes.ListProductTypes
		ProductTypeField.DataTextField = "ProductTypeName"
		ProductTypeField.DataValueField = "id"
		ProductTypeField.DataBind()
	End Sub

	Private Sub LoadVendors()
		VendorField.DataSource = TorriTra.IXNOTRO.Core.ContactServices.Vendors.ListVendors
		VendorField.DataTextField = "DisplayName"
		VendorField.DataValueField = "id"
		VendorField.DataBind()
	End Sub

	Private Sub LoadManufacturers()
		ManufacturerField.DataSource = TorriTra.IXNOTRO.Core.ContactServices.Manufacturers.ListManufacturers()
		ManufacturerField.DataTextField = "DisplayName"
		ManufacturerField.DataValueField = "id"
		ManufacturerField.DataBind()
	End Sub

	''' <summary>
	''' Fills the category repeater for the category whose id is in Session. A missing id means 0
	''' and a negative id is raised to 0. For a found category, the breadcrumb goes into
	''' CurrentCategory. Below id 0, a row "up one level" that points to the parent id comes first,
	''' and then the children follow. Example: for category 7 with parent 3, the rows are (3, "..
	''' (up one level)") followed by the children of 7. At id 0 only the children are listed.
	''' </summary>
	Private Sub LoadCategoryTree()
		Dim CatId As Integer = 0
		If Not Me.Session("InventoryPickerCategory") Is Nothing Then
			CatId = CType(Me.Session("InventoryPickerCategory"), Integer)
		End If
		If CatId < 0 Then
			CatId = 0
		End If
		Dim dtCategories As DataTable = New DataTable()
		dtCategories.Columns.Add("id", System.Type.GetType("System.Int32"))
		dtCategories.Columns.Add("CategoryName", System.Type.GetType("System.String"))
		'Write current category to screen
		Dim currCat As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(CatId)
		If Not currCat Is Nothing Then
			'Add current category to datatable
			Dim trail As System.Text.StringBuilder = New System.Text.StringBuilder()
			BuildTrail(currCat.ID, 0, trail)
			CurrentCategory.Text = trail.ToString()
			If CatId > 0 Then
				Dim cr As DataRow = dtCategories.NewRow()
				cr("id") = currCat.ParentID
				cr("CategoryName") = ".. (up one level)"
				dtCategories.Rows.Add(cr)
			End If
		Else
			' When no category is found, a message row with id 0 is shown, so clicking it goes
			' back to the top level.
			Dim cr As DataRow = dtCategories.NewRow()
			cr("id") = 0
			cr("CategoryName") = "The requested category couldn't be found."
			dtCategories.Rows.Add(cr)
		End If
		'Get Current Category's children and add to datatable.
		AddChildCategories(dtCategories, CatId)
		'Populate repeater with child categories
		CategoryRepeater.DataSource = dtCategories
		CategoryRepeater.DataBind()
	End Sub
	''' <summary>
	''' Copies each child row's "id" and "Name" into the repeater table's "id" and "CategoryName"
	''' columns. A null target or a null child table adds nothing.
	''' </summary>
	Private Sub AddChildCategories(ByVal dtCategories As DataTable, ByVal parentID As Integer)
		If Not dtCategories Is Nothing Then
			Dim dtChildren As DataTable = TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(parentID)
			If Not dtChildren Is Nothing Then
				Dim iCount As Integer
				For iCount = 0 To dtChildren.Rows.Count - 1
					Dim cr As DataRow = dtCategories.NewRow()
					cr("id") = dtChildren.Rows(iCount).Item("id")
					cr("CategoryName") = dtChildren.Rows(iCount).Item("Name")
					dtCategories.Rows.Add(cr)
				Next
			End If
		End If
	End Sub



	Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFind.Click
		DoSearch(SearchTypeField.SelectedValue, CInt(SearchFilterField.SelectedValue))
	End Sub
	''' <summary>
	''' Passed only to the keyword search as its result limit. The other searches are not given a
	''' limit here.
	''' </summary>
	Private _MaxResults As Integer = 1000
	''' <summary>
	''' Runs the search chosen by searchType and shows its rows through a DataView filtered by
	''' inventory status. It then saves all current input values to Session, even when the search
	''' returned nothing, so LoadLastSearch can repeat it.
	''' </summary>
	Private Sub DoSearch(ByVal searchType As String, ByVal filterType As Integer)
		Dim dtProducts As DataTable = New DataTable()
		Select Case searchType
			Case "Keyword"
				If KeywordField.Text.Trim = "" Then
					dtProducts = CatalogServices.Products.FindProductsByKeyword(KeywordField.Text, _MaxResults, TorriTra.IXNOTRO.Core.catalog.categorysortorder.UserDefined, True)
				Else
					dtProducts = CatalogServices.Products.FindProductsByKeyword(KeywordField.Text, _MaxResults, TorriTra.IXNOTRO.Core.catalog.categorysortorder.UserDefined, True)
				End If
			Case "Type"
				dtProducts = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindProductsByType_ADMIN(CInt(ProductTypeField.SelectedValue))
			Case "Category"
				' The tree is refreshed first, so after a category click the repeater shows the
				' newly chosen category's breadcrumb and children.
				LoadCategoryTree()
				' The category id is read from Session with the same defaulting as
				' LoadCategoryTree (none or negative becomes 0), so the products shown match the
				' tree.
				Dim tempInt As Integer = 0
				If Not Me.Session("InventoryPickerCategory") Is Nothing Then
					tempInt = CType(Me.Session("InventoryPickerCategory"), Integer)
				End If
				If tempInt < 0 Then
					tempInt = 0
				End If
				Dim selectedCategory As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(tempInt)
				If Not selectedCategory Is Nothing Then
					dtProducts = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProducts(selectedCategory)
				End If
				selectedCategory = Nothing
			Case "Vendor"
				dtProducts = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindByVendor_Admin(CInt(VendorField.SelectedValue))
			Case "Manufacturer"
				dtProducts = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindByManufacturer_Admin(CInt(ManufacturerField.SelectedValue))
		End Select
		' A filterType that matches no InventoryFilterType member falls to Case Else and shows
		' every row. Example: filter ShowProductsThatAreBackOrdered keeps only rows where
		' InventoryStatus = 2.
		If Not dtProducts Is Nothing Then
			Dim dv As DataView = dtProducts.DefaultView
			Select Case filterType
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowAllProducts)
					dv.RowFilter = ""
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowProductsThatAreNotSetToBeUnavailable)
					dv.RowFilter = " InventoryStatus <> 0"
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowProductsThatAreAvailable) '= 1, _
					dv.RowFilter = " InventoryStatus=1"
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowProductsThatAreBackOrdered) '= 2, _
					dv.RowFilter = " InventoryStatus=2"
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowProductsThatAreTemporarilyUnavailable) '= 3, _
					dv.RowFilter = " InventoryStatus=3"
				Case CInt(TorriTra.IXNOTRO.Core.Catalog.InventoryFilterType.ShowProductsThatAreNotAvailable) '= 0)
					dv.RowFilter = " InventoryStatus=0"
				Case Else
					dv.RowFilter = ""
			End Select
			dgProducts.DataSource = dv
			dgProducts.DataBind()
		End If
		' The keyword is stored trimmed, so a restored search shows the text without surrounding
		' spaces.
		Session("InventoryPickerSearchType") = searchType
		Session("InventoryPickerType") = ProductTypeField.SelectedValue
		Session("InventoryPickerVendor") = VendorField.SelectedValue
		Session("InventoryPickerManufacturer") = ManufacturerField.SelectedValue
		Session("InventoryPickerKeyword") = KeywordField.Text.Trim
		Session("InventoryPickerSearchFilter") = SearchFilterField.SelectedValue
		dtProducts = Nothing
	End Sub

	Private Sub SearchTypeField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchTypeField.SelectedIndexChanged
		SetSearchType(SearchTypeField.SelectedValue)
	End Sub

	''' <summary>
	''' Shows the input that belongs to the search type and hides the others, and loads that input's
	''' list where one is needed. Unknown types act like "Keyword". The find button is hidden for
	''' "Category" because a search there starts by clicking a category link.
	''' </summary>
	Private Sub SetSearchType(ByVal searchType As String)
		Select Case searchType
			Case "Keyword"
				Me.KeywordField.Visible = True
				Me.ProductTypeField.Visible = False
				Me.VendorField.Visible = False
				Me.ManufacturerField.Visible = False
				Me.btnFind.Visible = True
				Me.RowCategoryGrid.Visible = False
			Case "Type"
				LoadProductTypes()
				Me.KeywordField.Visible = False
				Me.ProductTypeField.Visible = True
				Me.VendorField.Visible = False
				Me.ManufacturerField.Visible = False
				Me.btnFind.Visible = True
				Me.RowCategoryGrid.Visible = False
			Case "Category"
				LoadCategoryTree()
				Me.KeywordField.Visible = False
				Me.ProductTypeField.Visible = False
				Me.VendorField.Visible = False
				Me.ManufacturerField.Visible = False
				Me.btnFind.Visible = False
				Me.RowCategoryGrid.Visible = True
			Case "Vendor"
				LoadVendors()
				Me.KeywordField.Visible = False
				Me.ProductTypeField.Visible = False
				Me.VendorField.Visible = True
				Me.ManufacturerField.Visible = False
				Me.btnFind.Visible = True
				Me.RowCategoryGrid.Visible = False
			Case "Manufacturer"
				LoadManufacturers()
				Me.KeywordField.Visible = False
				Me.ProductTypeField.Visible = False
				Me.VendorField.Visible = False
				Me.ManufacturerField.Visible = True
				Me.btnFind.Visible = True
				Me.RowCategoryGrid.Visible = False
			Case Else
				Me.KeywordField.Visible = True
				Me.ProductTypeField.Visible = False
				Me.VendorField.Visible = False
				Me.ManufacturerField.Visible = False
				Me.btnFind.Visible = True
				Me.RowCategoryGrid.Visible = False
		End Select
		' Results from the previous search type are cleared, and the grid goes back to its first
		' page, so old rows never appear under a new search type.
		dgProducts.CurrentPageIndex = 0
		dgProducts.DataSource = Nothing
		dgProducts.DataBind()
	End Sub

	''' <summary>
	''' Only data rows carry a category. Each link shows the category name, keeps its id in
	''' CommandArgument and routes clicks to SelectCategory_Click.
	''' </summary>
	Private Sub CategoryRepeater_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles CategoryRepeater.ItemDataBound
		If (e.Item.ItemType = ListItemType.AlternatingItem) Or (e.Item.ItemType = ListItemType.Item) Then
			Dim btnCategory As LinkButton = CType(e.Item.FindControl("btnCategory"), LinkButton)
			If Not btnCategory Is Nothing Then
				btnCategory.Text = CType(DataBinder.Eval(e.Item.DataItem, "CategoryName"), String)
				btnCategory.CommandArgument = CType(DataBinder.Eval(e.Item.DataItem, "id"), String)
				AddHandler btnCategory.Click, AddressOf Me.SelectCategory_Click
			End If
		End If
	End Sub

	''' <summary>
	''' Reads the category id from the clicked link, stores it as the current category and runs a
	''' category search with the current status filter.
	''' </summary>
	Private Sub SelectCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim lb As LinkButton = CType(sender, LinkButton)
		Dim id As Integer = CInt(lb.CommandArgument)
		Me.Session("InventoryPickerCategory") = id
		DoSearch("Category", CInt(SearchFilterField.SelectedValue))
	End Sub

	''' <summary>
	''' Builds a breadcrumb by recursing up the ParentID chain and inserting each name at the front.
	''' The separator is inserted before the parent's name, so it ends up between names. Example: C
	''' (parent B), B (parent A), A (parent 0) gives "A &amp;gt; B &amp;gt; C" with non-breaking
	''' spaces around the separator. The chain stops at a ParentID of 0 or less, or at an id that is
	''' not found.
	''' </summary>
	Private Sub BuildTrail(ByVal idNumber As Integer, ByVal depth As Integer, ByRef s As StringBuilder)
		Dim c As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(idNumber)
		If Not c Is Nothing Then
			If depth > 0 Then
				s.Insert(0, "&nbsp;&gt;&nbsp;")
			End If
			s.Insert(0, c.Name)
			If Not c.ParentID <= 0 Then
				BuildTrail(c.ParentID, depth + 1, s)
			End If
		End If
		c = Nothing
	End Sub

	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		Response.Redirect("Products_Products.aspx")
	End Sub

	''' <summary>
	''' Column 3 holds the status code as bound text, and this handler replaces it with status
	''' images. Products with a ChoiceCount above 0 have their action and quantity inputs hidden, so
	''' their stock cannot be changed from this grid.
	''' </summary>
	Private Sub dgProducts_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgProducts.ItemDataBound
		If (e.Item.ItemType = ListItemType.AlternatingItem) Or (e.Item.ItemType = ListItemType.Item) Then
			Dim status As String = e.Item.Cells(3).Text
			e.Item.Cells(3).Text = BuildStatusImages(status)
			Dim iChoices As Integer = CType(DataBinder.Eval(e.Item.DataItem, "ChoiceCount"), Integer)
			If iChoices > 0 Then
				Dim ActionField As DropDownList = CType(e.Item.FindControl("ActionField"), DropDownList)
				Dim QuantityField As TextBox = CType(e.Item.FindControl("QuantityField"), TextBox)
				If Not ActionField Is Nothing Then
					ActionField.Visible = False
				End If
				If Not QuantityField Is Nothing Then
					QuantityField.Visible = False
				End If
			End If

		End If
	End Sub

	''' <summary>
	''' Applies the chosen stock action to every data row whose quantity box is not blank. The
	''' product id comes from the grid's DataKeys at the row's index. The quantity must be an
	''' integer, because Int32.Parse throws on other text. An action value that matches none of the
	''' three methods changes nothing.
	''' </summary>
	Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSubmit.Click
		For Each r As DataGridItem In dgProducts.Items
			If (r.ItemType = ListItemType.AlternatingItem) Or (r.ItemType = ListItemType.Item) Then
				Dim productID As String = dgProducts.DataKeys.Item(r.ItemIndex)
				Dim ActionField As DropDownList = CType(r.FindControl("ActionField"), DropDownList)
				Dim QuantityField As TextBox = CType(r.FindControl("QuantityField"), TextBox)
				If Not ActionField Is Nothing AndAlso Not QuantityField Is Nothing AndAlso QuantityField.Text.Trim() <> "" Then
					Dim quantity As Integer = Int32.Parse(QuantityField.Text)
					Select Case ActionField.SelectedValue
						Case InventoryCountingMethod.Add '= 1, _
							TorriTra.IXNOTRO.Core.catalogservices.ProductInventory.AdjustProductInventory(productID, quantity)
						Case InventoryCountingMethod.Remove '= 2, _
							' Remove goes through the same adjustment call with the sign flipped.
							' Example: removing 5 adjusts the stock by -5.
							TorriTra.IXNOTRO.Core.catalogservices.ProductInventory.AdjustProductInventory(productID, -1 * quantity)
						Case InventoryCountingMethod.SetTo '= 3)
							TorriTra.IXNOTRO.Core.catalogservices.ProductInventory.SetProductInventoryTo(productID, quantity)
					End Select
				End If
			End If
		Next
		' The stored search runs again, so the grid shows the updated counts and the inputs are
		' cleared by the rebind.
		LoadLastSearch()
	End Sub
	''' <summary>
	''' Turns a status code into image HTML. "1" gives a green image, "0" a red one, "2"
	''' yellow/green, "3" yellow/red, and any other code a gray "Unknown" image.
	''' </summary>
	Private Function BuildStatusImages(ByVal statusCode As String) As String
		Dim returnStr As New System.Text.StringBuilder
		Select Case statusCode
			Case "1"
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Green.gif"" alt=""Available"" border=""0"">")
			Case "2"
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Yellow.gif"" alt=""Back Ordered"" border=""0"">")
				returnStr.Append("/")
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Green.gif"" alt=""Available"" border=""0"">")
			Case "3"
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Yellow.gif"" alt=""Back Ordered"" border=""0"">")
				returnStr.Append("/")
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Red.gif"" alt=""Not Available"" border=""0"">")
			Case "0"
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Red.gif"" alt=""Not Available"" border=""0"">")
			Case Else
				returnStr.Append("<img src=""../images/buttons/admin/RoundButtons/Gray.gif"" alt=""Unknown"" border=""0"">")
		End Select

		Return returnStr.ToString()
	End Function

	''' <summary>
	''' A change of status filter re-runs the current search type at once, with no click on the find
	''' button.
	''' </summary>
	Private Sub SearchFilterField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchFilterField.SelectedIndexChanged
		DoSearch(SearchTypeField.SelectedValue, CInt(SearchFilterField.SelectedValue))
	End Sub
End Class
