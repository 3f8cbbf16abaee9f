' Lets an administrator search the Amazon catalogue and copy a chosen result into the store as a
' new product. The selected search type drives two methods. SetMode relabels the keyword box and
' fills or hides the product-line list, and DoSearch picks the matching search call and binds its
' results to the grid. The current and total page numbers live in ViewState: a new search resets
' them, the two paging buttons move the current page, and DoSearch reads them on each call. A grid
' row's edit command looks that item up again by its key and builds a store product from it.
Partial Class products_amazon
    Inherits BaseAdminPage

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
    ''' Both permission checks run on every request, postbacks included, before any other work on
    ''' the page.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.AddAndEditProduct)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.EnableAmazonImport)

        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            ' Applies SetMode for the default search type so the keyword label and product-line
            ' list match it before the user changes anything.
            SetupSearch()
            ViewState.Item("CurrentPage") = 1
            ViewState.Item("TotalPages") = 1
        End If
    End Sub

    ''' <summary>
    ''' Converting the selected text to the search-mode enumeration goes through a String-to-number
    ''' conversion, so the list's values must be the numeric mode values; any other text raises an
    ''' invalid cast exception.
    ''' </summary>
    Private Sub SetupSearch()
        SetMode(CType(CType(lstSearchType.SelectedValue, String), TorriTra.AmazonWebServices3.AmazonSearchMode))
    End Sub

    Private Sub lstSearchType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSearchType.SelectedIndexChanged
        SetMode(CType(CType(lstSearchType.SelectedValue, String), TorriTra.AmazonWebServices3.AmazonSearchMode))
    End Sub
    ''' <summary>
    ''' Each mode sets the keyword label and decides whether a product-line list applies. Actor and
    ''' Director bind the video lines, Artist and UpcIsbn the music lines, Manufacturer the
    ''' manufacturer lines, and Keyword and BrowseNodeNumber the general lines. Asin, Author,
    ''' Blended and Similarity hide the list. A mode not named here leaves the controls as they
    ''' were. Every bound list shows DisplayName and posts back id, which DoSearch converts to the
    ''' matching product-line enumeration.
    ''' </summary>
    Private Sub SetMode(ByVal mode As TorriTra.AmazonWebServices3.AmazonSearchMode)
        Select Case mode
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Actor
                lblKeyword.Text = "Actor/Actress Name"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayVideoProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Artist
                lblKeyword.Text = "Artist Name"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayMusicProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            ' The list is hidden but keeps whatever it last held; DoSearch does not read it for
            ' the Asin, Author, Blended or Similarity searches.
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Asin
                lblKeyword.Text = "ASIN"
                lstProductLine.Visible = False
                lblProductLine.Enabled = False
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Author
                lblKeyword.Text = "Author Name"
                lstProductLine.Visible = False
                lblProductLine.Enabled = False
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Blended
                lblKeyword.Text = "Search Phrase"
                lstProductLine.Visible = False
                lblProductLine.Enabled = False
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.BrowseNodeNumber
                lblKeyword.Text = "Browse Node Number"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Director
                lblKeyword.Text = "Director Name"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayVideoProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Keyword
                lblKeyword.Text = "Keyword"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Manufacturer
                lblKeyword.Text = "Manufacturer Name"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayManufacturerProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
            ' Similarity also takes an ASIN as its input, hence the same label as the Asin case.
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.Similarity
                lblKeyword.Text = "ASIN"
                lstProductLine.Visible = False
                lblProductLine.Enabled = False
            ' The label says UPC while the list offers music lines; DoSearch passes the selection
            ' to UPCSearch as a music product line.
            Case TorriTra.AmazonWebServices3.AmazonSearchMode.UpcIsbn
                lblKeyword.Text = "UPC"
                lstProductLine.Visible = True
                lblProductLine.Enabled = True
                lstProductLine.DataSource = TorriTra.AmazonWebServices3.AmazonWebServices3.DisplayMusicProductLine
                lstProductLine.DataTextField = "DisplayName"
                lstProductLine.DataValueField = "id"
                lstProductLine.DataBind()
        End Select
    End Sub

    ''' <summary>
    ''' A new search always restarts at page 1. The label is cleared first so that, if DoSearch
    ''' fails before writing it, no figures from an earlier search remain.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        ViewState.Item("CurrentPage") = 1
        ViewState.Item("TotalPages") = 1
        dgResults.DataSource = Nothing
        lblResults.Text = ""
        DoSearch()
    End Sub
    ''' <summary>
    ''' Runs the search for the selected mode at the page stored in ViewState and binds the results
    ''' to the grid. As in SetMode, the selected text is matched against the numeric mode values.
    ''' The paged calls receive iTotalPages and iTotalItems, and whatever those variables hold
    ''' afterwards is stored and shown. Any exception, from a conversion or from the search call, is
    ''' reported through msg instead of escaping the page.
    ''' </summary>
    Private Sub DoSearch()
        Try
            Dim iPage, iTotalPages, iTotalItems As Integer
            Dim results As TorriTra.AmazonWebServices3.AmazonProductCollection
            iTotalItems = 0
            ' iTotalPages is seeded from ViewState. The Asin, Blended, Similarity and UPC searches
            ' take no paging arguments, so for them the stored total stays as it was and
            ' iTotalItems stays 0.
            iTotalPages = CInt(ViewState.Item("TotalPages"))
            Select Case CStr(lstSearchType.SelectedValue)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Actor
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.ActorSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonVideoProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Artist
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.ArtistSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonMusicProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Asin
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.AsinIsbnSearch(KeywordField.Text.Trim, TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Author
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.AuthorSearch(KeywordField.Text.Trim, TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Blended
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.BlendedSearch(KeywordField.Text.Trim, TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.BrowseNodeNumber
                    ' The browse-node input must be an integer; CInt on any other text throws, and
                    ' the Catch below reports it.
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.BrowseNodeSearch(CInt(KeywordField.Text.Trim), CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Director
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.DirectorSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonVideoProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Keyword
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.KeywordSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Manufacturer
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.ManufacturerSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonManufacturerProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy, CInt(ViewState.Item("CurrentPage")), iTotalPages, iTotalItems)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.Similarity
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.SimilaritySearch(KeywordField.Text.Trim, TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy)
                Case TorriTra.AmazonWebServices3.AmazonSearchMode.UpcIsbn
                    results = TorriTra.AmazonWebServices3.AmazonWebServices3.UPCSearch(KeywordField.Text.Trim, CType(CStr(lstProductLine.SelectedValue), TorriTra.AmazonWebServices3.AmazonMusicProductLine), TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID, TorriTra.AmazonWebServices3.AmazonSearchType.Heavy)
            End Select
            ' Storing the total here is what lets btnNext stop at the last page on later
            ' postbacks.
            ViewState.Item("TotalPages") = iTotalPages
            dgResults.DataSource = results
            dgResults.DataBind()
            ' For example, CurrentPage 3, iTotalPages 5 and iTotalItems 48 give "Page 3 of 5
            ' pages, 48 items."
            lblResults.Text = "Page " & ViewState.Item("CurrentPage") & " of " & iTotalPages & " pages, " & iTotalItems & " items."
            If results.Count < 1 Then msg.ShowWarning("No results were found")
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Moves back one page but never below page 1; at page 1 a click runs no search. The ViewState
    ''' values are Objects, so the comparison and the decrement rely on late binding.
    ''' </summary>
    Private Sub btnLast_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnLast.Click
        If ViewState.Item("CurrentPage") > 1 Then
            ViewState.Item("CurrentPage") -= 1
            DoSearch()
        End If
    End Sub

    ''' <summary>
    ''' Moves forward one page while below the stored total. With CurrentPage 4 and TotalPages 5, a
    ''' click searches page 5 and a further click does nothing. Each page re-reads the keyword and
    ''' mode currently in the controls, so changing them between clicks pages a different query.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNext.Click
        If ViewState.Item("CurrentPage") < ViewState.Item("TotalPages") Then
            ViewState.Item("CurrentPage") += 1
            DoSearch()
        End If
    End Sub

    ''' <summary>
    ''' Imports the clicked row. The row's data key is treated as an ASIN, fetched again from the
    ''' Amazon service, and copied into a new store Product. Earlier messages are cleared first so
    ''' only this outcome shows.
    ''' </summary>
    Private Sub dgResults_EditCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgResults.EditCommand
        Dim ProductId As String
        ProductId = CStr(dgResults.DataKeys.Item(CInt(e.Item.ItemIndex)))
        msg.Clear()
        If ProductId.Length > 0 Then
            Dim item As TorriTra.AmazonWebServices3.AmazonProduct = TorriTra.AmazonWebServices3.AmazonWebServices3.FindAmazonProduct(ProductId, TorriTra.IXNOTRO.Core.WebAppSettings.AmazonAssociateID)
            If Not item Is Nothing Then
                ' Try to create product
                Dim prod As TorriTra.IXNOTRO.Core.Catalog.Product = New TorriTra.IXNOTRO.Core.Catalog.Product
                ' The ASIN becomes the store product ID.
                prod.ID = item.Asin
                prod.CreationDate = Date.Now
                prod.DropShipMode = TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.MSDI
                prod.GiftWrapAllowed = False
                prod.ImageFileMedium = item.ImageURLMedium
                prod.ImageFileSmall = item.ImageURLSmall
                prod.InventoryAvailableQty = 1
                prod.InventoryNotAvailableStatus = TorriTra.IXNOTRO.Core.Catalog.ProductInventoryStatus.AllowBackOrder
                ' CDec raises an exception if a price cannot be converted, and no Try in this
                ' handler catches it.
                prod.ListPrice = CDec(item.ListPrice)
                prod.SitePrice = CDec(item.OurPrice)
                prod.MetaDescription = item.ProductName
                prod.MetaKeywords = item.ProductName
                prod.MetaTitle = item.ProductName
                prod.MinimumQty = 1
                prod.NonShipping = True
                prod.ProductName = item.ProductName
                prod.ProductTypeID = -100
                prod.Status = TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Active
                prod.TaxExempt = True
                prod.UseVolumePricing = False
                prod.VariantDisplay = TorriTra.IXNOTRO.Core.Catalog.VariantDisplayMode.Automatic

                ' A Nothing result is reported as an error; any other result is reported as
                ' success with the ASIN.
                Dim realprod As TorriTra.IXNOTRO.Core.Catalog.Product = TorriTra.IXNOTRO.Core.CatalogServices.Products.CreateNewProduct(prod)
                If realprod Is Nothing Then
                    msg.ShowError("Could not add product to store. Unknown Error.")
                Else
                    msg.ShowOK("Product " & item.Asin & " added to your store")
                End If
                realprod = Nothing
                prod = Nothing
            Else
                msg.ShowWarning("That ASIN could not be loaded from Amazon.com")
            End If
        Else
            msg.ShowWarning("No ASIN was found")
        End If
    End Sub

End Class
