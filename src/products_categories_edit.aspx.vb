' Admin page for editing a single catalog category. On first load it checks permissions, keeps the
' category id from the query string in ViewState, fills the vendor, manufacturer and type lists,
' and then copies the category into the form. Save, product selection and the four image-picker
' buttons all call SaveCurrentSettings first and redirect only if it succeeds. The image pickers
' send the user to ImageBrowser.aspx with a return URL back to this page, and LoadCategoryInfo
' reads the chosen path from a matching query key in place of the stored value.
#Region " Imports "

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security
#End Region

Partial Class products_categories_edit
    Inherits BaseAdminPage


#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on every request, postbacks included, before any category data is read or
        ' written.
        SOLNOROStore.CheckThisPage(RolePermission.SuperUser, RolePermission.ManageCatalog)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            ' Request.Params returns Nothing when "id" is absent, and that converts to 0. A
            ' non-numeric value throws on this implicit conversion.
            Dim ID As Integer = Request.Params("id")
            ' Negative ids and zero are both stored as 0.
            If ID > 0 Then
                ' This block runs only on the first load, so ViewState carries the id across
                ' postbacks. Every later handler reads "EditID" from here.
                ViewState("EditID") = ID
            Else
                ViewState("EditID") = 0
            End If
            ' The lists must be bound before LoadCategoryInfo, because it selects list items by
            ' value and needs the items to exist.
            PopulateDropdownLists()
            LoadCategoryInfo()
        End If
    End Sub

    ''' <summary>
    ''' If GetCategory returns Nothing, no control is filled and the form keeps its defaults.
    ''' </summary>
    Public Sub LoadCategoryInfo()
        Dim ccat As Catalog.Category = CatalogServices.Categories.GetCategory(CInt(ViewState("EditID")))
        If Not ccat Is Nothing Then
            NameField.Text = ccat.Name
            DescriptionField.Text = ccat.Description
            MetaDescriptionField.Text = ccat.MetaDescription
            MetaKeywordsField.Text = ccat.MetaKeywords
            MetaTitleField.Text = ccat.MetaTitle
            ImageField.Text = ccat.ImageURL
            ' When the user comes back from ImageBrowser, the picked path arrives under this key
            ' and replaces the stored URL. The other fields were already saved before leaving, so
            ' only the image field differs from the database.
            If Not Request.Params("BGImage") Is Nothing Then
                ImageField.Text = Request.Params("BGImage")
            End If

            ' If SourceType matches none of these cases, no source radio button is checked.
            ' SaveCurrentSettings then leaves SourceType unchanged.
            Select Case ccat.SourceType
                Case Catalog.CategorySourceType.Manufacturer
                    rbSourceManufacturer.Checked = True
                Case Catalog.CategorySourceType.ProductType
                    rbSourceType.Checked = True
                Case Catalog.CategorySourceType.Vendor
                    rbSourceVendor.Checked = True
                Case Catalog.CategorySourceType.Manual
                    rbSourceManual.Checked = True
                Case Catalog.CategorySourceType.PriceRange
                    rbSourcePrice.Checked = True
                Case Catalog.CategorySourceType.Latest
                    rbSourceLatest.Checked = True
            End Select

            Select Case ccat.DisplayType
                Case Catalog.CategoryDisplayType.DetailList
                    rbDisplayDetailList.Checked = True
                Case Catalog.CategoryDisplayType.Grid
                    rbDisplayGrid.Checked = True
                Case Catalog.CategoryDisplayType.List
                    rbDisplayList.Checked = True
            End Select

            ' The numeric values are converted implicitly to text. SaveCurrentSettings parses them
            ' back with CDec and CInt.
            PriceLowField.Text = ccat.PriceRangeLow
            PriceHighField.Text = ccat.PriceRangeHigh
            ' An id of 0 matches the "- No ... -" items that PopulateDropdownLists inserts with
            ' value 0.
            lstManufacturer.SelectByValue(CStr(ccat.ManufacturerID))
            lstVendor.SelectByValue(CStr(ccat.VendorID))
            lstType.SelectByValue(CStr(ccat.TypeID))

            ColumnsField.Text = ccat.GridColumns
            RowsField.Text = ccat.GridRows
            ListSizeField.Text = ccat.ListSize
            DetailListSizeField.Text = ccat.DetailListSize

            LatestProductCountField.Text = ccat.LatestProductCount

            chkShowDescription.Checked = ccat.ShowDescription
            chkShowTitle.Checked = ccat.ShowTitle

            BannerImageField.Text = ccat.BannerImageURL
            If Not Request.Params("BannerImage") Is Nothing Then
                BannerImageField.Text = Request.Params("BannerImage")
            End If
            MenuOffImageURLField.Text = ccat.MenuOffImageURL
            If Not Request.Params("MenuOff") Is Nothing Then
                MenuOffImageURLField.Text = Request.Params("MenuOff")
            End If
            MenuOnImageURLField.Text = ccat.MenuOnImageURL
            If Not Request.Params("MenuOn") Is Nothing Then
                MenuOnImageURLField.Text = Request.Params("MenuOn")
            End If

            chkCustomPageOn.Checked = ccat.CustomPageOn
            CustomPageURLField.Text = ccat.CustomPageURL
            chkCustomPageNewWindow.Checked = ccat.CustomPageOpenInNewWindow

            chkShowInTopMenu.Checked = ccat.ShowInTopMenu
            chkHidden.Checked = ccat.Hidden
        End If
        ccat = Nothing
    End Sub

    ''' <summary>
    ''' This runs only on the first load. The lists keep their items across postbacks, so
    ''' SaveCurrentSettings can read SelectedValue.
    ''' </summary>
    Private Sub PopulateDropdownLists()

        lstVendor.DataSource = ContactServices.Vendors.ListVendors
        lstVendor.DataTextField = "DisplayName"
        lstVendor.DataValueField = "id"
        lstVendor.DataBind()
        ' The placeholder is inserted after DataBind so that binding does not replace it. Its
        ' value 0 stands for no vendor.
        lstVendor.Items.Insert(0, New ListItem("- No Vendor -", 0))

        lstManufacturer.DataSource = ContactServices.Manufacturers.ListManufacturers
        lstManufacturer.DataTextField = "DisplayName"
        lstManufacturer.DataValueField = "id"
        lstManufacturer.DataBind()
        lstManufacturer.Items.Insert(0, New ListItem("- No Manufacturer -", 0))

        lstType.DataSource = CatalogServices.ProductTypes.ListProductTypes
        lstType.DataTextField = "ProductTypeName"
        lstType.DataValueField = "ID"
        ' There is no placeholder here, so when ListProductTypes returns rows, one of them is
        ' always selected and TypeID always gets a real type id.
        lstType.DataBind()

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles CancelButton.Click
        ' Leaves without calling SaveCurrentSettings, so unsaved edits are discarded.
        Response.Redirect("products_categories.aspx")
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SaveButton.Click
        If SaveCurrentSettings() Then
            Response.Redirect("products_categories.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the category is found and UpdateCategory reports success. Any
    ''' exception, such as CInt("") on an empty size field, is shown through msg and gives False.
    ''' Callers then stay on this page with the user's input intact.
    ''' </summary>
    Private Function SaveCurrentSettings() As Boolean
        ' Clears messages left by an earlier failed save so that only this attempt's errors show.
        msg.Clear()
        Try
            ' The category is read fresh by id and overwritten field by field. Properties not on
            ' the form keep their stored values.
            Dim ccat As Catalog.Category = CatalogServices.Categories.GetCategory(CInt(ViewState("EditID")))
            If Not ccat Is Nothing Then
                ccat.Name = NameField.Text
                ccat.Description = DescriptionField.Text
                ccat.MetaKeywords = MetaKeywordsField.Text
                ccat.MetaTitle = MetaTitleField.Text
                ccat.MetaDescription = MetaDescriptionField.Text
                ccat.ImageURL = ImageField.Text.Trim
                ' If no source button is checked, SourceType keeps its stored value.
                If rbSourceManual.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.Manual
                ElseIf rbSourceManufacturer.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.Manufacturer
                ElseIf rbSourcePrice.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.PriceRange
                ElseIf rbSourceType.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.ProductType
                ElseIf rbSourceVendor.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.Vendor
                ElseIf rbSourceLatest.Checked Then
                    ccat.SourceType = Catalog.CategorySourceType.Latest
                End If
                ' Grid is the fallback whenever neither List nor DetailList is checked.
                If rbDisplayList.Checked Then
                    ccat.DisplayType = Catalog.CategoryDisplayType.List
                ElseIf rbDisplayDetailList.Checked Then
                    ccat.DisplayType = Catalog.CategoryDisplayType.DetailList
                Else
                    ccat.DisplayType = Catalog.CategoryDisplayType.Grid
                End If
                ' CDec uses the current culture. For example, "12.50" parses as 12.5, while "abc"
                ' or an empty box throws and is caught below.
                ccat.PriceRangeLow = CDec(PriceLowField.Text)
                ccat.PriceRangeHigh = CDec(PriceHighField.Text)
                ccat.ManufacturerID = CInt(lstManufacturer.SelectedValue)
                ccat.VendorID = CInt(lstVendor.SelectedValue)
                ccat.TypeID = CInt(lstType.SelectedValue)
                ccat.GridColumns = CInt(ColumnsField.Text)
                ccat.GridRows = CInt(RowsField.Text)
                ccat.ListSize = CInt(ListSizeField.Text)
                ccat.DetailListSize = CInt(DetailListSizeField.Text)

                ccat.BannerImageURL = BannerImageField.Text

                ccat.LatestProductCount = CInt(LatestProductCountField.Text)
                ccat.ShowDescription = chkShowDescription.Checked
                ccat.ShowTitle = chkShowTitle.Checked
                ccat.CustomPageOn = chkCustomPageOn.Checked
                ccat.CustomPageURL = CustomPageURLField.Text.Trim
                ccat.CustomPageOpenInNewWindow = chkCustomPageNewWindow.Checked
                ccat.MenuOnImageURL = MenuOnImageURLField.Text.Trim
                ccat.MenuOffImageURL = MenuOffImageURLField.Text.Trim
                ccat.ShowInTopMenu = chkShowInTopMenu.Checked
                ccat.Hidden = chkHidden.Checked

                ' A False result from UpdateCategory gives False without any message in msg.
                If CatalogServices.Categories.UpdateCategory(ccat) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            msg.ShowException(ex)
            Return False
        End Try
    End Function

    Private Sub btnSelectProducts_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectProducts.Click
        If SaveCurrentSettings() Then
            ' Saving first means edits on this form are stored before the user moves to the
            ' product selection page for the same id.
            Response.Redirect("products_categories_edit_products.aspx?id=" & ViewState("EditID"))
        End If
    End Sub

    Private Sub btnSelectBackground_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectBackground.Click
        If SaveCurrentSettings() Then
            ' The return URL is URL-encoded so its own "?id=" stays inside one ReturnUrl value.
            ' ReturnName "BGImage" is the key LoadCategoryInfo checks. Background and banner start
            ' in images\categories.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" & Server.UrlEncode("products_categories_edit.aspx?id=" & ViewState("EditID")) & "&ReturnName=" & Server.UrlEncode("BGImage") & "&startDir=images\categories")
        End If

    End Sub

    Private Sub btnSelectBanner_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectBanner.Click
        If SaveCurrentSettings() Then
            ' Same flow as the background picker, but it uses the "BannerImage" key read back into
            ' BannerImageField.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" & Server.UrlEncode("products_categories_edit.aspx?id=" & ViewState("EditID")) & "&ReturnName=" & Server.UrlEncode("BannerImage") & "&startDir=images\categories")
        End If
    End Sub

    Private Sub btnSelectMenuOff_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectMenuOff.Click
        If SaveCurrentSettings() Then
            ' Menu images start browsing at the images folder, and the path comes back under
            ' "MenuOff".
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" & Server.UrlEncode("products_categories_edit.aspx?id=" & ViewState("EditID")) & "&ReturnName=" & Server.UrlEncode("MenuOff") & "&startDir=images")
        End If

    End Sub

    Private Sub btnSelectMenuOn_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectMenuOn.Click
        If SaveCurrentSettings() Then
            ' Mirrors the MenuOff picker, using the "MenuOn" key that LoadCategoryInfo applies to
            ' MenuOnImageURLField.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" & Server.UrlEncode("products_categories_edit.aspx?id=" & ViewState("EditID")) & "&ReturnName=" & Server.UrlEncode("MenuOn") & "&startDir=images")
        End If

    End Sub

End Class
