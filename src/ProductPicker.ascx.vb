' A web user control for finding catalog products by keyword, product type, category, vendor or
' manufacturer and ticking rows in a paged grid. SetSearchType shows the input for a mode, loads
' that mode's dropdown and empties the grid. DoSearch fills the grid and then saves the mode, its
' inputs and the grid page to session state. On the first request, LoadLastSearch reads those
' session values back and reruns the saved search. Category mode browses a tree instead: clicking
' a category link stores its id in session and reruns the search, which redraws the tree and the
' breadcrumb trail.
Imports TorriTra.IXNOTRO.Core.Catalog

Public Class ProductPicker
	Inherits System.Web.UI.UserControl

	''' <summary>
	''' Only the keyword search uses this cap on the number of rows; the other modes pass no limit.
	''' </summary>
	Private _MaxResults As Integer = 1000

	Property MaxResults() As Integer
		Get
			Return _MaxResults
		End Get
		Set(ByVal Value As Integer)
			_MaxResults = Value
		End Set
	End Property

	''' <summary>
	''' Gives the host page the inner grid, so it can change columns or paging settings.
	''' </summary>
	ReadOnly Property ProductList() As DataGrid
		Get
			Return dgProducts
		End Get
	End Property

	''' <summary>
	''' The grid's first column must be a RowSelectorColumn, or the cast below throws. Its selected
	''' indexes refer to items on the page shown now. Cell 1 of each of those rows is read as text.
	''' For example, with rows 0 and 2 ticked, the list holds two strings.
	''' </summary>
	ReadOnly Property SelectedProducts() As ArrayList
		Get
			Dim sArr As New ArrayList
			Dim nIndex As Integer

			For Each nIndex In CType(dgProducts.Columns(0), MetaBuilders.WebControls.RowSelectorColumn).SelectedIndexes
				sArr.Add(dgProducts.Items(nIndex).Cells(1).Text)
			Next
			Return sArr
		End Get
	End Property

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Session state is restored only on the first request. On postbacks, the Find button, grid
		' paging and category links run the search themselves.
		If Not Page.IsPostBack = True Then
			LoadLastSearch()
		End If

		' This runs on every request, postbacks included. Category links get their Click handler
		' only while the repeater binds, so the tree must be rebound before postback events fire.
		If SearchTypeField.SelectedValue = "Category" Then
			RowCategoryGrid.Visible = True
			LoadCategoryTree()
		Else
			RowCategoryGrid.Visible = False
		End If
	End Sub

	''' <summary>
	''' The page index is set after SetSearchType, because that call resets the page to 0. It is set
	''' before DoSearch, so the grid binds at the saved page. Saved dropdown values are selected
	''' after SetSearchType has reloaded that dropdown's items.
	''' </summary>
	Public Sub LoadLastSearch()
		If Session("ProductPickerSearchType") IsNot Nothing Then
			'also wind last dg page
			Dim lastPage As Integer = 0
			If Session("ProductPickerLastPage") IsNot Nothing Then
				' Session values are Objects and are converted to Integer implicitly here.
				lastPage = Session("ProductPickerLastPage")
			End If

			SearchTypeField.SelectByValue(Session("ProductPickerSearchType"))
			Dim sType As Object = Session("ProductPickerSearchType")
			' A saved type that matches no case restores only the mode dropdown's selection and
			' runs no search.
			Select Case sType
				Case "Keyword"
					SetSearchType("Keyword")
					dgProducts.CurrentPageIndex = lastPage
					If Session("ProductPickerKeyword") IsNot Nothing Then
						KeywordField.Text = Session("ProductPickerKeyword")
					End If
					DoSearch("Keyword")
					Exit Select
				Case "Type"
					SetSearchType("Type")
					dgProducts.CurrentPageIndex = lastPage
					If Session("ProductPickerType") IsNot Nothing Then
						ProductTypeField.SelectByValue(Session("ProductPickerType"))
					End If
					DoSearch("Type")
					Exit Select
				' Category has no input field to restore; DoSearch reads the category id straight
				' from session.
				Case "Category"
					SetSearchType("Category")
					dgProducts.CurrentPageIndex = lastPage
					DoSearch("Category")
					Exit Select
				Case "Vendor"
					SetSearchType("Vendor")
					dgProducts.CurrentPageIndex = lastPage
					If Session("ProductPickerVendor") IsNot Nothing Then
						VendorField.SelectByValue(Session("ProductPickerVendor"))
					End If
					DoSearch("Vendor")
					Exit Select
				Case "Manufacturer"
					SetSearchType("Manufacturer")
					dgProducts.CurrentPageIndex = lastPage
					If Session("ProductPickerManufacturer") IsNot Nothing Then
						ManufacturerField.SelectByValue(Session("ProductPickerManufacturer"))
					End If
					DoSearch("Manufacturer")
					Exit Select
			End Select
		End If
	End Sub

	Private Sub LoadProductTypes()
		ProductTypeField.DataSource = TorriTra.IXNOTRO.Core.CatalogServices.ProductTypes.ListProductTypes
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
		ManufacturerField.DataSource = TorriTra.IXNOTRO.Core.ContactServices.Manufacturers.ListManufacturers
		ManufacturerField.DataTextField = "DisplayName"
		ManufacturerField.DataValueField = "id"
		ManufacturerField.DataBind()
	End Sub

	''' <summary>
	''' Builds an id/CategoryName table for the repeater. It starts with an "up one level" row
	''' pointing at the parent, except at root 0, followed by the children of the current category.
	''' A missing or negative session id means root 0. If the category isn't found, a message row
	''' with id 0 is added instead, so clicking it returns to the root. The breadcrumb label is only
	''' updated when the category is found.
	''' </summary>
	Private Sub LoadCategoryTree()
		Dim CatID As Integer
		Dim child As TorriTra.IXNOTRO.Core.Catalog.Category
		Dim newRow As DataRow

		CatID = 0
		If Session("ProductPickerCategory") IsNot Nothing Then
			CatID = Session("ProductPickerCategory")
		End If

		If CatID < 0 Then CatID = 0

		Dim dtCategories As New DataTable
		dtCategories.Columns.Add("id", Type.GetType("System.Int32"))
		dtCategories.Columns.Add("CategoryName", Type.GetType("System.String"))

		child = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(CatID)
		If child IsNot Nothing Then
			Dim p As New Text.StringBuilder
			BuildTrail(child.ID, 0, p)
			CurrentCategory.Text = p.ToString

			' Example: CatID 12 whose ParentID is 5 gives a first row with id 5, labelled ".. (up
			' one level)".
			If CatID > 0 Then
				newRow = dtCategories.NewRow
				newRow.Item("id") = child.ParentID
				newRow.Item("CategoryName") = ".. (up one level)"
				dtCategories.Rows.Add(newRow)
			End If
		Else
			newRow = dtCategories.NewRow
			newRow.Item("id") = 0
			newRow.Item("CategoryName") = "The requested category couldn't be found."
			dtCategories.Rows.Add(newRow)
		End If

		AddChildCategories(dtCategories, CatID)

		CategoryRepeater.DataSource = dtCategories
		CategoryRepeater.DataBind()
	End Sub

	''' <summary>
	''' Copies each child's id and Name into the id and CategoryName columns. A Nothing table or a
	''' Nothing service result leaves dtCategories unchanged.
	''' </summary>
	Private Sub AddChildCategories(ByVal dtCategories As DataTable, ByVal parentID As Integer)
		Dim dtChildCategories As DataTable
		Dim newRow As DataRow

		If dtCategories Is Nothing Then Exit Sub
		dtChildCategories = TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(parentID)
		If dtChildCategories Is Nothing Then Exit Sub

		For i As Integer = 0 To dtChildCategories.Rows.Count - 1
			newRow = dtCategories.NewRow
			newRow.Item("id") = dtChildCategories.Rows(i).Item("id")
			newRow.Item("CategoryName") = dtChildCategories.Rows(i).Item("Name")
			dtCategories.Rows.Add(newRow)
		Next
	End Sub

	Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFind.Click
		' A new search starts at page 0, so a page index kept from the earlier result cannot
		' exceed the new result's page count.
		dgProducts.CurrentPageIndex = 0
		DoSearch(SearchTypeField.SelectedValue)
	End Sub

	''' <summary>
	''' Chooses the service call by mode and binds its result. It then saves the mode, all three
	''' dropdown values, the trimmed keyword and the page index, whatever the mode, so
	''' LoadLastSearch can rebuild the whole control. An unknown mode binds nothing but still saves.
	''' </summary>
	Private Sub DoSearch(ByVal searchType As String)
		Dim dt As New DataTable

		Select Case searchType
			Case "Keyword"
				If KeywordField.Text.Trim = "" Then
					dt = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindProductsByKeyword(KeywordField.Text, _MaxResults, CategorySortOrder.Unknown_NotSet, True)
				Else
					dt = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindProductsByKeyword(KeywordField.Text, _MaxResults, CategorySortOrder.Unknown_NotSet, True)
				End If

			Case "Type"
				' The selected value is the product type id bound in LoadProductTypes.
				dt = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindProductsByType_ADMIN(CType(ProductTypeField.SelectedValue, Integer))

			Case "Category"
				' The tree and trail are redrawn for the current session category before its
				' products are fetched. The id is clamped to 0 here, the same way as in
				' LoadCategoryTree.
				LoadCategoryTree()
				Dim CatID As Integer = 0
				Dim c As Category
				If Session("ProductPickerCategory") IsNot Nothing Then
					CatID = Session("ProductPickerCategory")
				End If
				If CatID < 0 Then CatID = 0

				c = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(CatID)
				If c IsNot Nothing Then
					' If the category isn't found, dt stays the empty table created above, so the
					' grid binds with no rows.
					dt = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetProducts(c)
				End If
				c = Nothing

			Case "Vendor"
				dt = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindByVendor_Admin(VendorField.SelectedValue)

			Case "Manufacturer"
				dt = TorriTra.IXNOTRO.Core.CatalogServices.Products.FindByManufacturer_Admin(ManufacturerField.SelectedValue)
		End Select

		' dt is only Nothing when a service call returned Nothing; the grid then keeps its
		' previous rows.
		If dt IsNot Nothing Then
			dgProducts.DataSource = dt
			dgProducts.DataBind()
		End If

		Session("ProductPickerSearchType") = searchType
		Session("ProductPickerType") = ProductTypeField.SelectedValue
		Session("ProductPickerVendor") = VendorField.SelectedValue
		Session("ProductPickerManufacturer") = ManufacturerField.SelectedValue
		Session("ProductPickerKeyword") = KeywordField.Text.Trim

		'last grid page
		Session("ProductPickerLastPage") = dgProducts.CurrentPageIndex

		dt = Nothing
	End Sub

	''' <summary>
	''' The DataGrid shows the slice of its data source chosen by CurrentPageIndex, so the search is
	''' rerun and rebound after the new page is set.
	''' </summary>
	Private Sub dgProducts_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgProducts.PageIndexChanged
		dgProducts.CurrentPageIndex = e.NewPageIndex
		DoSearch(SearchTypeField.SelectedValue)
	End Sub

	''' <summary>
	''' Changing the mode only resets the inputs and grid. No search runs until Find is clicked or a
	''' category is picked.
	''' </summary>
	Private Sub SearchTypeField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchTypeField.SelectedIndexChanged
		SetSearchType(SearchTypeField.SelectedValue)
	End Sub

	''' <summary>
	''' Shows only the input for the given mode, loads that mode's dropdown from its service and
	''' clears the grid at page 0. Category mode hides the Find button, because selecting a category
	''' runs the search. An unknown mode is treated like Keyword.
	''' </summary>
	Private Sub SetSearchType(ByVal searchType As String)
		Select Case searchType
			Case "Keyword"
				KeywordField.Visible = True
				ProductTypeField.Visible = False
				VendorField.Visible = False
				ManufacturerField.Visible = False
				btnFind.Visible = True
				RowCategoryGrid.Visible = False

			Case "Type"
				LoadProductTypes()
				KeywordField.Visible = False
				ProductTypeField.Visible = True
				VendorField.Visible = False
				ManufacturerField.Visible = False
				btnFind.Visible = True
				RowCategoryGrid.Visible = False

			Case "Category"
				LoadCategoryTree()
				KeywordField.Visible = False
				ProductTypeField.Visible = False
				VendorField.Visible = False
				ManufacturerField.Visible = False
				btnFind.Visible = False
				RowCategoryGrid.Visible = True

			Case "Vendor"
				LoadVendors()
				KeywordField.Visible = False
				ProductTypeField.Visible = False
				VendorField.Visible = True
				ManufacturerField.Visible = False
				btnFind.Visible = True
				RowCategoryGrid.Visible = False

			Case "Manufacturer"
				LoadManufacturers()
				KeywordField.Visible = False
				ProductTypeField.Visible = False
				VendorField.Visible = False
				ManufacturerField.Visible = True
				btnFind.Visible = True
				RowCategoryGrid.Visible = False

			Case Else
				KeywordField.Visible = True
				ProductTypeField.Visible = False
				VendorField.Visible = False
				ManufacturerField.Visible = False
				btnFind.Visible = True
				RowCategoryGrid.Visible = False
		End Select

		dgProducts.CurrentPageIndex = 0
		dgProducts.DataSource = Nothing
		dgProducts.DataBind()
	End Sub

	''' <summary>
	''' Runs for each data row of the repeater. It puts the category name on the link and the id in
	''' CommandArgument, then wires the click handler. This wiring exists only for binds made during
	''' the current request.
	''' </summary>
	Private Sub CategoryRepeater_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles CategoryRepeater.ItemDataBound
		If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
			Dim linkCategory As LinkButton

			linkCategory = CType(e.Item.FindControl("btnCategory"), LinkButton)
			If linkCategory IsNot Nothing Then
				linkCategory.Text = DataBinder.Eval(e.Item.DataItem, "CategoryName")
				linkCategory.CommandArgument = DataBinder.Eval(e.Item.DataItem, "id")
				AddHandler linkCategory.Click, AddressOf SelectCategory_Click
			End If
		End If
	End Sub

	''' <summary>
	''' Stores the clicked id as the current category, resets the grid to page 0 and runs a category
	''' search. That search redraws the tree one level down, or up for the "up one level" row.
	''' </summary>
	Private Sub SelectCategory_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim s As String
		Dim CatID As Integer

		s = CType(sender, LinkButton).CommandArgument

		CatID = CInt(s)
		Session("ProductPickerCategory") = CatID

		dgProducts.CurrentPageIndex = 0
		DoSearch("Category")
	End Sub

	''' <summary>
	''' Writes into one shared StringBuilder. depth counts how many levels above the starting
	''' category the walk has gone, and only levels above the start get the separator.
	''' </summary>
	Private Sub BuildTrail(ByVal idNumber As Integer, ByVal depth As Integer, ByRef s As Text.StringBuilder)
		Dim c As Category

		c = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(idNumber)
		If c IsNot Nothing Then
			If depth > 0 Then
				s.Insert(0, "&nbsp;&gt;&nbsp;")
			End If
			s.Insert(0, c.Name)
			If c.ParentID > 0 Then
				' Each level is inserted at the front, so the trail reads root first. For Boots
				' under Shoes, "Boots" is written first, then "Shoes&nbsp;&gt;&nbsp;" goes before
				' it. The walk stops at a ParentID of 0 or less, or at an id that isn't found.
				BuildTrail(c.ParentID, depth + 1, s)
			End If
		End If
		c = Nothing
	End Sub

	''' <summary>
	''' Column 3 must hold the product's status code as text; it is replaced with the status image
	''' markup.
	''' </summary>
	Private Sub dgProducts_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgProducts.ItemDataBound
		If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.AlternatingItem Or e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Item Then
			Dim stat As String = e.Item.Cells(3).Text
			e.Item.Cells(3).Text = BuildStatusImages(stat)
		End If

	End Sub

	''' <summary>
	''' Maps a status code to image tags. "1" is available and "0" is not available. "2" shows back
	''' ordered and available, while "3" shows back ordered and not available. Any other value,
	''' including an empty cell, gives the gray Unknown image.
	''' </summary>
	Private Function BuildStatusImages(ByVal statusCode As String) As String
		Dim sb As New System.Text.StringBuilder
		Select Case statusCode
			Case "1" 'available
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Green.gif"" alt=""Available"" border=""0"">")
			Case "2" 'backorder
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Yellow.gif"" alt=""Back Ordered"" border=""0"">")
				sb.Append("/")
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Green.gif"" alt=""Available"" border=""0"">")
			Case "3" 'backorder no avail
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Yellow.gif"" alt=""Back Ordered"" border=""0"">")
				sb.Append("/")
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Red.gif"" alt=""Not Available"" border=""0"">")
			Case "0" 'not avail.
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Red.gif"" alt=""Not Available"" border=""0"">")
			Case Else 'unknown status
				sb.Append("<img src=""../images/buttons/admin/RoundButtons/Gray.gif"" alt=""Unknown"" border=""0"">")
		End Select
		Return sb.ToString
	End Function

	Protected WithEvents RowCategoryGrid As System.Web.UI.HtmlControls.HtmlTableRow
	Protected WithEvents KeywordField As System.Web.UI.WebControls.TextBox
	Protected WithEvents VendorField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents ProductTypeField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents btnFind As System.Web.UI.WebControls.ImageButton
	Protected WithEvents CurrentCategory As System.Web.UI.WebControls.Label
	Protected WithEvents dgProducts As System.Web.UI.WebControls.DataGrid
	Protected WithEvents ManufacturerField As TorriTra.WebControls.SelectDropDownList
	Protected WithEvents CategoryRepeater As System.Web.UI.WebControls.Repeater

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

	''' <summary>
	''' Its values are compared as strings against Keyword, Type, Category, Vendor and Manufacturer
	''' throughout this control.
	''' </summary>
	Protected WithEvents SearchTypeField As TorriTra.WebControls.SelectDropDownList
End Class
