' Runs an admin page for editing one sale. On the first request it stores the sale ID from the
' request in ViewState and fills every control from the stored sale through LoadSale. Each add or
' remove button follows the same order: SaveSaleInfo writes the form back, a DiscountingServices
' call runs for each chosen item, and LoadSale rebuilds the controls from storage. ViewState("ID")
' is the key that every postback handler relies on. Save returns to products_sales.aspx only if
' the sale could be loaded, and Cancel returns there as well, first deleting the sale when the
' request carries doc=1.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TorriTra.IXNOTRO.DataLayer
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.Discounting
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.DiscountingServices
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' The page state lives in the controls and in ViewState("ID"), and the class keeps no fields of
''' its own beyond them.
''' </summary>
Public Class Sales_Edit
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents tblEdit As System.Web.UI.WebControls.Table
    Protected WithEvents inStartDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnPickStartDate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents calStartDate As System.Web.UI.WebControls.Calendar
    Protected WithEvents inEndDate As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnPickEndDate As System.Web.UI.WebControls.ImageButton
    Protected WithEvents calEndDate As System.Web.UI.WebControls.Calendar
    Protected WithEvents DiscountTypeList As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents AmountField As System.Web.UI.WebControls.TextBox
    Protected WithEvents amountLabel As System.Web.UI.WebControls.Label
    Protected WithEvents chkAllowSaleBelowCost As System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnAddCategories As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelCategories As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlCategories As System.Web.UI.WebControls.Panel
    Protected WithEvents btnAddProducts As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelProducts As System.Web.UI.WebControls.ImageButton
    Protected WithEvents pnlProducts As System.Web.UI.WebControls.Panel
    Protected WithEvents CancelButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents SaveButton As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Holds the categories already attached to the sale, one item per category, with the category
    ''' ID as the value and its name as the text.
    ''' </summary>
    Protected WithEvents CategoriesField As System.Web.UI.WebControls.ListBox
    ''' <summary>
    ''' Holds the categories from the full tree that are not yet in the sale. Selected items here
    ''' are what btnAddCategories attaches.
    ''' </summary>
    Protected WithEvents lstCategories As System.Web.UI.WebControls.ListBox
    Protected WithEvents ProductsField As System.Web.UI.WebControls.ListBox
    Protected WithEvents lblServerTime2 As System.Web.UI.WebControls.Label
    Protected WithEvents lblServerTime1 As System.Web.UI.WebControls.Label
    Protected WithEvents rbSaleTypeStoreWide As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbSaleTypeCategory As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rbSaleTypeProduct As System.Web.UI.WebControls.RadioButton
    Protected WithEvents trCategory As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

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
    ''' Declared outside the designer region; its SelectedProducts list is the only source of
    ''' products for btnAddProducts.
    ''' </summary>
    Protected WithEvents ProductPicker1 As ProductPicker

    ''' <summary>
    ''' Both permission checks run on every request, postbacks included, each call being given a
    ''' single permission.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(New RolePermission() {RolePermission.LevelThree})
        SOLNOROStore.CheckThisPage(New RolePermission() {RolePermission.ProductSales})

        ' Setup happens only on the first request, because postbacks keep control values in view
        ' state and the handlers reload the controls themselves.
        If Page.IsPostBack = False Then
            'change meta tags properties
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

            ' Request(...) looks through the query string, form, cookies and server variables
            ' without regard to case, so "id" and "ID" read the same value. Convert.ToInt32 throws
            ' on text that is not numeric.
            If Not Request("id") Is Nothing Then
                ' Stored in ViewState so that later postbacks keep the sale key without reading
                ' the request again.
                ViewState("ID") = Convert.ToInt32(Request("ID"))
                LoadSale()
            End If
        End If

        ' The row is hidden on every request, whatever the sale type.
        trCategory.Visible = False

        ' Both labels are refreshed on every request, so the user sees the server clock next to
        ' each date field.
        lblServerTime1.Text = "(Current Server Time is " & Date.Now.ToString & ")"
        lblServerTime2.Text = "(Current Server Time is " & Date.Now.ToString & ")"
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Overwrites every form control with the stored values of the sale in ViewState("ID"). It runs
    ''' on the first load and after each add or remove, so any edit that has not been saved is lost
    ''' unless SaveSaleInfo ran first.
    ''' </summary>
    Private Sub LoadSale()
        msg.Clear()

        Dim oSale As Sale
        oSale = New Sale
        If oSale.Load(ViewState("ID")) Then
            'populate fields
            Select Case oSale.SaleType
                Case SaleType.StoreWideSale
                    rbSaleTypeStoreWide.Checked = True
                Case SaleType.Product
                    rbSaleTypeProduct.Checked = True
                Case SaleType.Category
                    rbSaleTypeCategory.Checked = True
            End Select
            ' Panel visibility follows whichever radio button was just checked.
            SetSaleTypeDisplays()

            Dim oLi As ListItem
            ' A list value matches when it equals DiscountType as a number. ClearSelection runs
            ' before each match, so at most one item ends up selected, and that item is the last
            ' one that matches.
            For Each oLi In DiscountTypeList.Items
                If CDbl((oLi.Value)) = oSale.DiscountType Then
                    DiscountTypeList.ClearSelection()
                    oLi.Selected = True
                End If
            Next
            SetDiscountTypeLabel()

            'amount
            AmountField.Text = oSale.Amount

            'allows dropping below item cost
            chkAllowSaleBelowCost.Checked = oSale.AllowSaleBelowCost

            'startdate
            inStartDate.Text = oSale.StartDate.ToShortDateString

            'enddate
            inEndDate.Text = oSale.EndDate.ToShortDateString

            'populate list boxes
            'categories
            CategoriesField.Items.Clear()
            ' When the sale has no categories, the list box stays empty.
            If Not oSale.Categories Is Nothing Then
                Dim oItem As ListItem
                Dim i As Integer
                For i = 0 To oSale.Categories.Length - 1
                    oItem = New ListItem
                    oItem.Value = oSale.Categories(i).ID
                    oItem.Text = oSale.Categories(i).Name
                    CategoriesField.Items.Add(oItem)
                    oItem = Nothing
                Next
            End If

            'products
            ProductsField.Items.Clear()
            If Not oSale.Products Is Nothing Then
                Dim i As Integer
                Dim oItem As ListItem
                For i = 0 To oSale.Products.Length - 1
                    oItem = New ListItem
                    oItem.Value = oSale.Products(i).ID
                    oItem.Text = oSale.Products(i).Name
                    ProductsField.Items.Add(oItem)
                    oItem = Nothing
                Next
            End If

            'category list
            lstCategories.Items.Clear()
            ' Builds the picker of categories that can still be added. Each tree row is compared
            ' with every category already in the sale and skipped on an ID match. Indentation
            ' comes from Depth: a row with Depth 2 and Name "Shoes" shows as "......Shoes".
            Dim dt As DataTable = CatalogServices.Categories.GetFullCategoryTree()
            Dim rowIndex As Integer
            Dim j As Integer
            Dim thisExists As Boolean = False
            If dt Is Nothing = False Then
                For rowIndex = 0 To dt.Rows.Count - 1
                    thisExists = False
                    If Not oSale.Categories Is Nothing Then
                        For j = 0 To oSale.Categories.Length - 1
                            If oSale.Categories(j).ID = dt.Rows(rowIndex)("ID") Then
                                thisExists = True
                            End If
                        Next
                    End If
                    If Not thisExists Then
                        Dim oItem As New ListItem
                        oItem.Value = dt.Rows(rowIndex)("ID")
                        For j = 1 To CInt(dt.Rows(rowIndex)("Depth"))
                            oItem.Text &= "..."
                        Next
                        oItem.Text &= dt.Rows(rowIndex)("Name")
                        lstCategories.Items.Add(oItem)
                        oItem = Nothing
                    End If
                    thisExists = False
                Next
            End If
        Else
            ' The error message includes the ID that failed to load, and none of the controls is
            ' changed.
            msg.ShowError("Couldn't Load Sale ID " & ViewState("ID") & "!")
        End If

    End Sub

    ''' <summary>
    ''' A store-wide sale hides both panels and a product sale shows only the products panel. Any
    ''' other state, including none of the buttons being checked, shows the categories panel.
    ''' </summary>
    Private Sub SetSaleTypeDisplays()
        If rbSaleTypeStoreWide.Checked Then
            pnlCategories.Visible = False
            pnlProducts.Visible = False
        ElseIf rbSaleTypeProduct.Checked Then
            pnlProducts.Visible = True
            pnlCategories.Visible = False
        Else
            pnlProducts.Visible = False
            pnlCategories.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Changing the discount type updates the unit label next to the amount.
    ''' </summary>
    Private Sub DiscountTypeList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscountTypeList.SelectedIndexChanged
        SetDiscountTypeLabel()
    End Sub

    ''' <summary>
    ''' CStr on an enum gives its numeric text, so the list item values must be the numeric enum
    ''' values for a match. If the value matches none of the four cases, the label keeps its
    ''' previous text.
    ''' </summary>
    Private Sub SetDiscountTypeLabel()
        Dim SelectedValue As String = DiscountTypeList.SelectedValue
        If SelectedValue = CStr(SaleDiscountType.CategoryGroupDiscountPercentage) Then
            amountLabel.Text = "percent"
        ElseIf SelectedValue = CStr(SaleDiscountType.CategoryGroupDiscountAmount) Then
            amountLabel.Text = "currency amount"
        ElseIf SelectedValue = CStr(SaleDiscountType.ProductGroupDiscountPercentage) Then
            amountLabel.Text = "percent"
        ElseIf SelectedValue = CStr(SaleDiscountType.ProductGroupDiscountAmount) Then
            amountLabel.Text = "currency amount"
        End If

    End Sub

    ''' <summary>
    ''' Toggles the calendar. When opening it, the text box date is shown as the calendar's
    ''' selection. If the text does not parse, the text box is overwritten with the calendar's
    ''' current SelectedDate, which is DateTime.MinValue when nothing was ever selected.
    ''' </summary>
    Private Sub btnPickStartDate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPickStartDate.Click
        If calStartDate.Visible Then
            calStartDate.Visible = False
        Else
            If inStartDate.Text.Length > 0 Then
                Try
                    calStartDate.SelectedDate = Date.Parse(String.Format("{0:d}", inStartDate.Text))
                Catch ex As Exception
                    inStartDate.Text = calStartDate.SelectedDate
                End Try
            End If
            calStartDate.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Works the same way as the start date picker, but for the end date controls.
    ''' </summary>
    Private Sub btnPickEndDate_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnPickEndDate.Click
        If calEndDate.Visible Then
            calEndDate.Visible = False
        Else
            If inEndDate.Text.Length > 0 Then
                Try
                    calEndDate.SelectedDate = Date.Parse(String.Format("{0:d}", inEndDate.Text))
                Catch ex As Exception
                    inEndDate.Text = calEndDate.SelectedDate
                End Try
            End If
            calEndDate.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the picked date into the text box through an implicit Date-to-String conversion, and
    ''' then hides the calendar.
    ''' </summary>
    Private Sub calEndDate_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles calEndDate.SelectionChanged
        inEndDate.Text = calEndDate.SelectedDate
        calEndDate.Visible = False
    End Sub

    Private Sub calStartDate_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles calStartDate.SelectionChanged
        inStartDate.Text = calStartDate.SelectedDate
        calStartDate.Visible = False
    End Sub

    ''' <summary>
    ''' Saving first keeps pending field edits, because LoadSale afterwards overwrites them.
    ''' SaveSaleInfo throws if the amount or a date does not parse, and the add step then never
    ''' runs.
    ''' </summary>
    Private Sub btnAddCategories_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddCategories.Click
        'save
        SaveSaleInfo()

        'do
        Dim i As Integer
        ' Each selected category is attached separately, using its ID from the list item value.
        For i = 0 To lstCategories.Items.Count - 1
            If lstCategories.Items(i).Selected Then
                DiscountingServices.Sales.AddCategoryToSale(CInt(lstCategories.Items(i).Value), ViewState("ID"))
            End If
        Next

        'reload
        LoadSale()
    End Sub

    Private Sub btnDelCategories_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelCategories.Click
        'save
        SaveSaleInfo()

        'do
        Dim i As Integer
        ' Removes every selected category currently in the sale, then reloads the lists from
        ' storage.
        For i = 0 To CategoriesField.Items.Count - 1
            If CategoriesField.Items(i).Selected Then
                DiscountingServices.Sales.RemoveCategoryFromSale(CInt(CategoriesField.Items(i).Value), ViewState("ID"))
            End If
        Next

        'reload
        LoadSale()
    End Sub

    Private Sub btnAddProducts_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddProducts.Click
        'save
        SaveSaleInfo()

        'do
        Dim i As Integer
        ' Every entry in SelectedProducts is sent as a string product ID together with the sale
        ' ID.
        For i = 0 To ProductPicker1.SelectedProducts.Count - 1
            DiscountingServices.Sales.AddProductToSale(CStr(ProductPicker1.SelectedProducts(i)), CInt(ViewState("ID")))
        Next

        'reload
        LoadSale()
    End Sub

    Private Sub btnDelProducts_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelProducts.Click
        'save
        SaveSaleInfo()

        'do
        Dim i As Integer
        ' The item value is the product ID that LoadSale stored, and it is passed as text.
        For i = 0 To ProductsField.Items.Count - 1
            If ProductsField.Items(i).Selected Then
                DiscountingServices.Sales.RemoveProductFromSale(ProductsField.Items(i).Value, CInt(ViewState("ID")))
            End If
        Next

        'reload
        LoadSale()
    End Sub

    ''' <summary>
    ''' When the doc parameter equals 1, the sale named by the id request parameter is deleted
    ''' before leaving the page. The delete uses that parameter rather than ViewState. A missing doc
    ''' parameter does not compare equal, so nothing is deleted.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles CancelButton.Click
        If Request.Params("doc") = 1 Then
            'delete
            DiscountingServices.Sales.DeleteSale(CInt(Request.Params("id")))
        End If
        Response.Redirect("products_sales.aspx")
    End Sub

    ''' <summary>
    ''' A False result means the sale could not be loaded. Parse failures throw instead of returning
    ''' False.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles SaveButton.Click
        If SaveSaleInfo() Then
            Response.Redirect("products_sales.aspx")
        Else
            msg.ShowError("Unable to save sale.")
        End If

    End Sub

    ''' <summary>
    ''' Reloads the stored sale, overwrites its fields from the form, and calls Update. It returns
    ''' False only when the load fails, and a bad amount or date raises an exception before Update.
    ''' </summary>
    Private Function SaveSaleInfo() As Boolean
        Dim valid As Boolean = False
        'save info
        Dim oSale As New Sale

        If oSale.Load(ViewState("ID")) Then
            'save
            If rbSaleTypeStoreWide.Checked Then oSale.SaleType = SaleType.StoreWideSale Else If rbSaleTypeProduct.Checked Then oSale.SaleType = SaleType.Product Else oSale.SaleType = SaleType.Category

            ' The selected value is a string and is converted implicitly to the DiscountType
            ' property's type.
            oSale.DiscountType = DiscountTypeList.SelectedValue

            oSale.Amount = Convert.ToDouble(AmountField.Text)
            oSale.AllowSaleBelowCost = chkAllowSaleBelowCost.Checked
            oSale.StartDate = Date.Parse(inStartDate.Text)
            oSale.EndDate = Date.Parse(inEndDate.Text)
            ' Moves the end to the last second of the chosen day. For example, a date that parses
            ' to midnight becomes midnight of the next day and then 23:59:59 of the original day,
            ' so the sale covers that whole day.
            oSale.EndDate = oSale.EndDate.AddDays(1)
            oSale.EndDate = oSale.EndDate.AddSeconds(-1)
            oSale.Update()
            oSale = Nothing

            valid = True
        Else
            oSale = Nothing
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' All three sale-type buttons share SetSaleTypeDisplays, so changing any of them shows the
    ''' matching panel.
    ''' </summary>
    Private Sub rbSaleTypeStoreWide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSaleTypeStoreWide.CheckedChanged
        SetSaleTypeDisplays()
    End Sub

    Private Sub rbSaleTypeCategory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSaleTypeCategory.CheckedChanged
        SetSaleTypeDisplays()
    End Sub

    Private Sub rbSaleTypeProduct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSaleTypeProduct.CheckedChanged
        SetSaleTypeDisplays()
    End Sub

#End Region

End Class
