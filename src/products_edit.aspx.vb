' Code-behind for an admin page that edits one catalog product, identified by the "id" query
' parameter and kept in ViewState across postbacks. Page_Load rebuilds the product into the field
' p on every request, fills the lookup lists and form fields on the first request only, and
' re-creates one dynamic control per product property on every request. Products whose
' ProductTypeID is -100 get a reduced layout with only status and meta fields, saved by
' SaveSettingsAmazon. All others use the main panel, saved by SaveSettings, which reloads the
' product, copies every field back, writes property values and calls Update.
Partial Class products_products_edit
	Inherits BaseAdminPage

	'needed for fn
	Dim p As TorriTra.IXNOTRO.Core.Catalog.Product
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

	''' <summary>
	''' Both permission checks run before any product data is read.
	''' </summary>
	Public Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.CatalogManagement)
		TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.Admin_InventoryManager)

		' The ID is captured from the query string only on the first request. Postbacks read it
		' back from ViewState, so the product being edited stays fixed for the life of the form.
		If Page.IsPostBack = False Then
			Dim strID As String = ""
			strID = Request.Params("id")
			ViewState("ID") = strID
		End If

		'Verify and Bind Product
		p = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProductHeavy(ViewState("ID"), True)

		' Lookup lists are bound before LoadProductInfo because its SelectByValue calls need the
		' items to exist already. On postbacks, view state restores both the lists and the field
		' values.
		If Page.IsPostBack = False Then
			' These set the page's own meta tags from site-wide settings, not from the product.
			MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
			MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

			' load lookups.
			LoadTaxClasses()
			PopulateDropShipAddresses()

			LoadProductInfo()
		End If

		' Runs on postbacks too: dynamic controls must exist again by the time posted values are
		' applied and click handlers run. Without this, SavePropertyValues would find no
		' "Property" controls and would save nothing for them.
		Call CreatePropertyControls()

	End Sub

#Region "Dynamic Properties"
	''' <summary>
	''' Copies the loaded product into one of two layouts, chosen by ProductTypeID. A missing
	''' product shows an error naming the requested ID instead.
	''' </summary>
	Private Sub LoadProductInfo()

		If Not p Is Nothing Then
			lblProductID.Text = p.ID()
			' For -100 the main panel is hidden, so only the status checkbox and the three meta
			' fields are editable. Names and prices are shown as formatted labels only.
			If p.ProductTypeID = -100 Then
				Me.tblAmazon.Visible = True
				Me.pnlMain.Visible = False
				Me.lblAmazonProductName.Text = p.ProductName
				Me.lblAmazonListPrice.Text = String.Format("{0:c}", p.ListPrice)
				Me.lblAmazonSitePrice.Text = String.Format("{0:c}", p.SitePrice)
				If p.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Active Then
					chkAmazonActive.Checked = True
				Else
					chkAmazonActive.Checked = False
				End If
				MetaDescriptionAmazon.Text = p.MetaDescription
				MetaKeywordsAmazon.Text = p.MetaKeywords
				MetaTitleAmazon.Text = p.MetaTitle
			Else
				Me.tblAmazon.Visible = False
				Me.pnlMain.Visible = True
				ProductNameField.Text = p.ProductName
				MinimumQtyField.Text = p.MinimumQty
				chkGiftWrapAllowed.Checked = p.GiftWrapAllowed
				ShortDescriptionField.Text = p.ShortDescription
				LongDescriptionField.Text = p.LongDescription
				' A stored minimum below 1 is shown as 1, so a stored 0 displays 1. Non-numeric
				' text makes the conversion throw, and the text is then left unchanged.
				Try
					If CType(Me.MinimumQtyField.Text, Integer) < 1 Then Me.MinimumQtyField.Text = 1
				Catch ex As Exception
				End Try
				ListPriceField.Text = p.ListPrice
				SitePriceField.Text = p.SitePrice
				SiteCostField.Text = p.SiteCost
				If p.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Active Then
					chkActive.Checked = True
				Else
					chkActive.Checked = False
				End If
				ShippingWeightField.Text = p.ShippingWeight
				ShippingLengthField.Text = p.ShippingLength
				ShippingWidthField.Text = p.ShippingWidth
				ShippingHeightField.Text = p.ShippingHeight

				' taxes
				'Set Current taxclass
				lstTaxClass.SelectByValue(p.TaxClass)
				chkTaxExempt.Checked = p.TaxExempt

				' dropship stuff.
				lstManufacturers.SelectByValue(p.ManufacturerID)
				lstVendors.SelectByValue(p.VendorID)
				' Checks one radio button matching the stored mode. A mode outside the three cases
				' leaves all three unchecked.
				SetDropShipMode(p.DropShipMode)

				lstVariantDisplayMode.SelectByValue(p.VariantDisplay)

				chkNonShipping.Checked = p.NonShipping
				chkShipSeparately.Checked = p.ShipSeparately

				MetaDescriptionField.Text = p.MetaDescription
				MetaKeywordsField.Text = p.MetaKeywords
				MetaTitleField.Text = p.MetaTitle

				' Shipping - Alternate Pricing

				ExtraShipFeeField.Text = p.ExtraShipFee

			End If
		Else
			msg.ShowError("Couldn't load Product ID " & ViewState("ID"))
		End If

	End Sub

	''' <summary>
	''' Builds one input row per entry in p.Properties, picking the control kind from TypeCode.
	''' Stored values are loaded only on the first request; on postbacks the posted values are kept.
	''' A TypeCode outside the four cases gets no row.
	''' </summary>
	Private Sub CreatePropertyControls()
		If p Is Nothing Then Exit Sub

		For x As Integer = 0 To p.Properties.Length - 1
			Select Case p.Properties(x).TypeCode

				Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.CurrencyBox
					' create textbox control.
					Dim txt As New TextBox
					If Page.IsPostBack = False Then
						txt.Text = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(x).ID)
					End If
					txt.Rows = 1
					txt.Columns = 10
					' The ID pattern "Property" plus the property ID is the key SavePropertyValues
					' uses with FindControl, so the two must stay in step.
					txt.ID = "Property" & p.Properties(x).ID
					txt.CssClass = "FormInput"
					AddPropertyRow(p.Properties(x).DisplayName, _
									   New System.Web.UI.WebControls.WebControl() {txt})


				' Choices are bound on every request, before the saved value is selected, so the
				' list is never empty when a selection is made.
				Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.DropDown
					Dim dd As New TorriTra.WebControls.SelectDropDownList
					dd.DataSource = TorriTra.IXNOTRO.Core.CatalogServices.ProductProperties.GetChoices(p.Properties(x).ID)
					dd.DataValueField = "id"
					dd.DataTextField = "ChoiceName"
					dd.DataBind()

					If Page.IsPostBack = False Then
						' set selected item.
						dd.SelectByValue( _
						  TorriTra.IXNOTRO.Core.CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(x).ID))
					End If
					dd.ID = "Property" & p.Properties(x).ID
					dd.CssClass = "FormInput"
					AddPropertyRow(p.Properties(x).DisplayName, _
								   New System.Web.UI.WebControls.WebControl() {dd})


				Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.MemoBox
					'create Multi-lineTextbox control
					Dim memo As New TorriTra.WebControls.UnindentedTextBox
					If Me.Page.IsPostBack = False Then
						memo.Text = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(x).ID)
					End If
					memo.Rows = 5
					memo.Columns = 30
					memo.TextMode = TextBoxMode.MultiLine
					memo.ID = "Property" & p.Properties(x).ID
					memo.CssClass = "FormInput"
					AddPropertyRow(p.Properties(x).DisplayName, _
								   New System.Web.UI.WebControls.WebControl() {memo})

				Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.DateBox

					'create dateTimeTextbox control
					Dim dt As New TorriTra.WebControls.DropdownDate
					' The year lists span fifty years on either side of the current year.
					dt.SetYearRange(DateTime.Now.AddYears(-50).Year, DateTime.Now.AddYears(50).Year)
					If Page.IsPostBack = False Then
						' Parsed with en-US rules, matching the culture SavePropertyValues uses to
						' format the date. A value saved there reads back here in the same
						' month/day/year order.
						dt.SelectedDate = DateTime.Parse(TorriTra.IXNOTRO.Core.CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(x).ID), System.Globalization.CultureInfo.CreateSpecificCulture("en-US"))
					End If
					dt.ID = "Property" & p.Properties(x).ID
					dt.CssClass = "FormInput"
					AddPropertyRow(p.Properties(x).DisplayName, _
								   New System.Web.UI.WebControls.WebControl() {dt})

			End Select
		Next

	End Sub

	''' <summary>
	''' Appends a two-cell row to tblGeneral, after any rows already in it: a right-aligned label,
	''' and a cell holding the given controls in array order. Rows therefore appear in the order of
	''' p.Properties.
	''' </summary>
	Private Sub AddPropertyRow(ByVal propertyName As String, ByVal propertyControls() As System.Web.UI.WebControls.WebControl)

		Dim tr As New HtmlTableRow
		Dim td As HtmlTableCell
		Dim td2 As HtmlTableCell

		' create cell for label
		td = New HtmlTableCell
		td.Attributes.Add("Class", "FormLabel")
		td.Align = "right"
		td.VAlign = "top"
		td.InnerText = propertyName

		'create cell for controls
		td2 = New HtmlTableCell
		td2.Attributes.Add("Class", "FormLabel")
		td2.Align = "left"
		td2.VAlign = "top"
		Dim x As Integer
		For x = 0 To propertyControls.Length - 1
			td2.Controls.Add(propertyControls(x))
		Next

		' add cells to rows
		tr.Cells.Add(td)
		tr.Cells.Add(td2)

		' add rows to table.
		tblGeneral.Rows.Add(tr)

		' cleanup row variables
		td2 = Nothing
		td = Nothing
		tr = Nothing
	End Sub

#End Region

#Region "Static Properties"

	''' <summary>
	''' The placeholder carries value 0, so a product with TaxClass 0 selects it, and saving with it
	''' selected stores 0.
	''' </summary>
	Private Sub LoadTaxClasses()
		'Populate all taxclasses...
		lstTaxClass.DataSource = TorriTra.IXNOTRO.Core.TaxServices.TaxesClasses.ListTaxClasses
		lstTaxClass.DataValueField = "id"
		lstTaxClass.DataTextField = "DisplayName"
		lstTaxClass.DataBind()
		' add generic one in case of no tax class
		lstTaxClass.Items.Insert(0, New ListItem("- No Tax Class -", 0))

	End Sub


	Private Sub SetDropShipMode(ByVal mode As TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode)
		Select Case mode
			Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Store
				rbDropShipStore.Checked = True
			Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Vendor
				rbDropShipVendor.Checked = True
			Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Manufacturer
				rbDropShipManufacturer.Checked = True
		End Select
	End Sub

	''' <summary>
	''' Like the tax list, each list gets a leading entry with value 0. A product with VendorID or
	''' ManufacturerID 0 maps to "none", and that round-trips on save.
	''' </summary>
	Private Sub PopulateDropShipAddresses()
		' Vendors...
		lstVendors.DataSource = TorriTra.IXNOTRO.Core.ContactServices.Vendors.ListVendors()
		lstVendors.DataTextField = "DisplayName"
		lstVendors.DataValueField = "id"
		lstVendors.DataBind()
		' add generic one in case of no vendor
		lstVendors.Items.Insert(0, New ListItem("- No Vendor -", 0))

		lstManufacturers.DataSource = TorriTra.IXNOTRO.Core.ContactServices.Manufacturers.ListManufacturers
		lstManufacturers.DataTextField = "DisplayName"
		lstManufacturers.DataValueField = "id"
		lstManufacturers.DataBind()
		' add generic one in case of no manufacturer
		lstManufacturers.Items.Insert(0, New ListItem("- No Manufacturer -", 0))

		' done.
	End Sub

	''' <summary>
	''' Fetches a fresh product with GetProduct rather than reusing p, then overwrites every
	''' editable field from the form. Conversion errors throw inside the Try; the remaining fields,
	''' the property values and the Update call are then skipped, and the exception is shown through
	''' msg.
	''' </summary>
	Public Sub SaveSettings()
		msg.Clear()

		Dim prod As New TorriTra.IXNOTRO.Core.Catalog.Product
		prod = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProduct(ViewState("ID"), True)
		If Not prod Is Nothing Then

			Try
				' save info.
				If Me.chkActive.Checked = True Then
					prod.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Active
				Else
					prod.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.NotActive
				End If
				prod.ProductName = ProductNameField.Text
				' Non-numeric text here, or in the price, dimension and fee fields below, throws
				' and lands in the Catch. Nothing is written in that case.
				prod.MinimumQty = System.Convert.ToInt32(MinimumQtyField.Text)
				prod.VariantDisplay = lstVariantDisplayMode.SelectedValue

				prod.ListPrice = System.Convert.ToDecimal(ListPriceField.Text)
				prod.SitePrice = System.Convert.ToDecimal(SitePriceField.Text)
				prod.SiteCost = System.Convert.ToDecimal(SiteCostField.Text)
				prod.MetaTitle = Me.MetaTitleField.Text.Trim
				prod.MetaKeywords = Me.MetaKeywordsField.Text.Trim
				prod.MetaDescription = Me.MetaDescriptionField.Text.Trim

				prod.TaxExempt = chkTaxExempt.Checked
				prod.TaxClass = CType(lstTaxClass.SelectedValue, Integer)

				prod.ShippingWeight = System.Convert.ToDouble(ShippingWeightField.Text)
				prod.ShippingLength = System.Convert.ToDouble(ShippingLengthField.Text)
				prod.ShippingWidth = System.Convert.ToDouble(ShippingWidthField.Text)
				prod.ShippingHeight = System.Convert.ToDouble(ShippingHeightField.Text)

				' dropship info.
				If rbDropShipStore.Checked = True Then
					prod.DropShipMode = TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Store
				ElseIf rbDropShipVendor.Checked = True Then
					prod.DropShipMode = TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Vendor
				Else
					prod.DropShipMode = TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.Manufacturer
				End If

				prod.ManufacturerID = CType(lstManufacturers.SelectedValue, Integer)
				prod.VendorID = CType(lstVendors.SelectedValue, Integer)

				prod.GiftWrapAllowed = chkGiftWrapAllowed.Checked
				prod.ShortDescription = ShortDescriptionField.Text
				prod.LongDescription = LongDescriptionField.Text
				prod.ShipSeparately = chkShipSeparately.Checked
				prod.NonShipping = chkNonShipping.Checked
				prod.ExtraShipFee = System.Convert.ToDecimal(Me.ExtraShipFeeField.Text)
				' Property values are written by separate calls before Update. They persist even
				' when Update then returns False.
				Me.SavePropertyValues(prod)

				If TorriTra.IXNOTRO.Core.CatalogServices.Products.Update(prod) = True Then
					msg.ShowOK("Changes Saved!")
				Else
					msg.ShowError("Error While Saving Product")
				End If

			Catch ex As Exception
				msg.ShowException(ex)
			End Try

		Else
			msg.ShowError("Error While Setting Up Product To Save")
		End If
		prod = Nothing
	End Sub

	''' <summary>
	''' Saves only status and the three meta fields for the reduced layout. Every other product
	''' field keeps what GetProduct returned.
	''' </summary>
	Public Sub SaveSettingsAmazon()
		msg.Clear()

		Dim prod As New TorriTra.IXNOTRO.Core.Catalog.Product
		prod = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProduct(ViewState("ID"), True)
		If Not prod Is Nothing Then

			Try
				' save info.
				If Me.chkAmazonActive.Checked = True Then
					prod.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Active
				Else
					prod.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.NotActive
				End If
				prod.MetaTitle = Me.MetaTitleAmazon.Text.Trim
				prod.MetaKeywords = Me.MetaKeywordsAmazon.Text.Trim
				prod.MetaDescription = Me.MetaDescriptionAmazon.Text.Trim
				If TorriTra.IXNOTRO.Core.CatalogServices.Products.Update(prod) = True Then
					msg.ShowOK("Changes Saved!")
				Else
					msg.ShowError("Error While Saving Product")
				End If

			Catch ex As Exception
				msg.ShowException(ex)
			End Try

		Else
			msg.ShowError("Error While Setting Up Product To Save")
		End If
		prod = Nothing
	End Sub

	''' <summary>
	''' Walks the product type's current property list, not p.Properties, and looks up each
	''' property's control by its "Property" ID. Properties with no matching control are skipped.
	''' Each value is stored in a form the matching branch of CreatePropertyControls reads back.
	''' </summary>
	Private Sub SavePropertyValues(ByVal prod As TorriTra.IXNOTRO.Core.Catalog.Product)
		Dim pt As New TorriTra.IXNOTRO.Core.Catalog.ProductType
		' If the product type can't be found, no property values are saved, with no message.
		pt = TorriTra.IXNOTRO.Core.CatalogServices.ProductTypes.GetProductType(prod.ProductTypeID)
		If Not pt Is Nothing Then

			Dim dt As DataTable = TorriTra.IXNOTRO.Core.CatalogServices.ProductTypes.GetCurrentPropertiesAsDataTable(pt.ID)

			Dim x As Integer
			Dim ctl As System.Web.UI.WebControls.WebControl
			For x = 0 To dt.Rows.Count - 1
				Dim prop As New TorriTra.IXNOTRO.Core.Catalog.ProductProperty
				prop = TorriTra.IXNOTRO.Core.CatalogServices.ProductProperties.GetProperty(dt.Rows(x)("id"))
				ctl = Me.FindControl("Property" & prop.ID)
				If Not ctl Is Nothing Then
					Select Case prop.TypeCode
						Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.MemoBox
							TorriTra.IXNOTRO.Core.CatalogServices.Products.SetPropertyValue(prod.ID, prop.ID, CType(ctl, System.Web.UI.WebControls.TextBox).Text.Trim)
						Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.CurrencyBox
							Dim d As Decimal = 0
							Try
								' Text that doesn't convert is stored as 0; for example, "abc"
								' saves 0 rather than failing the whole save.
								d = CType(CType(ctl, System.Web.UI.WebControls.TextBox).Text, Decimal)
							Catch ex As Exception
								d = 0
							End Try
							TorriTra.IXNOTRO.Core.CatalogServices.Products.SetPropertyValue(prod.ID, prop.ID, d)
						Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.DateBox
							' "{0:d}" under en-US gives the short month/day/year form, which
							' DateTime.Parse in CreatePropertyControls reads back with the same
							' culture.
							TorriTra.IXNOTRO.Core.CatalogServices.Products.SetPropertyValue(prod.ID, prop.ID, String.Format(System.Globalization.CultureInfo.CreateSpecificCulture("en-US"), "{0:d}", CType(ctl, TorriTra.WebControls.DropdownDate).SelectedDate))
						Case TorriTra.IXNOTRO.Core.Catalog.ProductPropertyType.DropDown
							TorriTra.IXNOTRO.Core.CatalogServices.Products.SetPropertyValue(prod.ID, prop.ID, CType(ctl, TorriTra.WebControls.SelectDropDownList).SelectedValue)
					End Select
				End If
				ctl = Nothing
				prop = Nothing
			Next

		End If
		pt = Nothing
	End Sub

	Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
		SaveSettings()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
		Response.Redirect("products_products.aspx")
	End Sub

	''' <summary>
	''' Switching tabs also saves the main form, so edits are written before another tab is shown.
	''' </summary>
	Public Sub TabButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles producttabs.ButtonClicked
		SaveSettings()
	End Sub
#End Region

	Private Sub btnCancelAmazon_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancelAmazon.Click
		Response.Redirect("products_products.aspx")
	End Sub

	Private Sub btnSaveAmazon_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveAmazon.Click
		SaveSettingsAmazon()
	End Sub
End Class
