' Renders a store product page and turns the shopper's selections into shopping-cart lines.
' Page_Load loads the product into the shared field p on every request and runs the pricing
' pipeline on it. It then fills the page either from the Amazon cache or from the local catalog.
' The choice controls are rebuilt on postbacks as well as on the first load, so the click handlers
' can find them by ID: "Choice" plus the choice ID, or "VariantRadio" / "VariantQty" plus an
' inventory key. The add button picks one of three add-to-cart routines by the product's variant
' display mode, adds any selected accessories through QuickAddProduct, and redirects to cart.aspx.
' Session("LastCategoryID") links the breadcrumb update to the continue-shopping redirect.
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports System.Text
Imports TorriTra.AmazonWebServices3
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.Orders

Public Class productinfo1
    Inherits BaseStorePage

    Public sZoomImageHREF As String = ""

    ''' <summary>
    ''' Holds the product for the current request. Page_Load replaces it on every request, postbacks
    ''' included, and every loader and add-to-cart routine reads it instead of taking it as a
    ''' parameter, so none of them may run before Page_Load has set it. Locals named p inside the
    ''' accessory loops hide this field only within those loop bodies.
    ''' </summary>
    Private p As Product  '  declared here so it can be used wherever in the class

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Server controls bound to the page markup by ID. WithEvents lets btnAddButton_Click and
    ''' WishListButton_Click attach through Handles clauses. The choice controls, grid table, radio
    ''' buttons and quantity boxes are not declared here, because they are created in code on each
    ''' request.
    ''' </summary>
    Protected WithEvents lblName As System.Web.UI.WebControls.Label
    Protected WithEvents inQty As System.Web.UI.WebControls.TextBox
    Protected WithEvents valQty As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents val2Qty As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents valSummary As System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents btnAddButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents WishListButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MainImage As System.Web.UI.WebControls.Image
    Protected WithEvents lblSitePriceName As System.Web.UI.WebControls.Label
    Protected WithEvents lblSitePrice As System.Web.UI.WebControls.Label
    Protected WithEvents lblListPriceName As System.Web.UI.WebControls.Label
    Protected WithEvents lblListPrice As System.Web.UI.WebControls.Label
    Protected WithEvents tblProperties As System.Web.UI.WebControls.Table
    Protected WithEvents tblOptions As System.Web.UI.WebControls.Table
    Protected WithEvents lstProperties As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblYouSaveLabel As System.Web.UI.WebControls.Label
    Protected WithEvents lblYouSave As System.Web.UI.WebControls.Label
    Protected WithEvents trListPrice As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trYouSave As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblQuantity As System.Web.UI.WebControls.Label
    Protected WithEvents pnlVolumeDiscounts As System.Web.UI.WebControls.Panel
    Protected WithEvents lblVolumeDiscounts As System.Web.UI.WebControls.Label
    Protected WithEvents dgVolumeDiscounts As System.Web.UI.WebControls.DataGrid
    Protected WithEvents ZoomLink As System.Web.UI.HtmlControls.HtmlAnchor
    Protected WithEvents lblDescription As System.Web.UI.WebControls.Label
    Protected WithEvents imgZoom As System.Web.UI.WebControls.Image
    Protected WithEvents tdWishList As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents AmazonBuyLink As System.Web.UI.WebControls.Literal
    Protected WithEvents ProductPageContainer As System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents lblSKU As System.Web.UI.WebControls.Label
    Protected WithEvents lblSKUTitle As System.Web.UI.WebControls.Label
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'This method call is required by the Web Form Designer
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Work inside the IsPostBack block happens only on the first request. Loading the product and
    ''' building its property list and choice controls happens every time, because ASP.NET raises
    ''' button click events after Load and the handlers need p and the dynamic controls to exist
    ''' again with their posted values.
    ''' </summary>
    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then '  first time page is loaded

            '  get meta data and populate controls on page
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            ' Site-wide meta defaults are set first so LoadProductInfo or LoadAmazonProduct can
            ' replace them with product-specific text when the product has any.
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet

            PageTitle = "Product Details"
            Me.lblListPriceName.Text = SiteTerms.GetTerm("ListPrice")
            Me.lblSitePriceName.Text = SiteTerms.GetTerm("SitePrice")
            Me.lblSKUTitle.Text = SiteTerms.GetTerm("SKU")

            Me.imgZoom.ImageUrl = ImageHelper.GetThemedButton("MorePictures.gif")
            btnAddButton.ImageUrl = ImageHelper.GetThemedButton("AddToCart.gif")
            WishListButton.ImageUrl = ImageHelper.GetThemedButton("AddToWishList.gif")
            ' The wish-list cell and button are shown only to signed-in shoppers; this runs only
            ' on the first load, so the setting carries through postbacks in view state.
            If SOLNOROStore.IsUserAuthenticated Then
                Me.tdWishList.Visible = True
                Me.WishListButton.Visible = True
            Else
                Me.tdWishList.Visible = False
                Me.WishListButton.Visible = False
            End If

            '  get product info from query string
            ViewState("ProductID") = Request.Params("ProductID")
            ' The product ID is copied into ViewState only here, and later requests read it back
            ' from ViewState. The literal ID GIFTCERTIFICATE is not a catalog product: it sends
            ' the shopper to the gift certificate page, and Response.Redirect ends the request, so
            ' nothing below runs.
            If ViewState("ProductID") = "GIFTCERTIFICATE" Then
                Response.Redirect("GiftCertificate.aspx")
            End If


            ' Both quantity validators show the themed error icon in place of their own text.
            val2Qty.Text = ImageHelper.GetErrorIconTag()
            valQty.Text = ImageHelper.GetErrorIconTag()

        End If

        '  populate the product from ID in query string and database
        p = New Catalog.Product

        ' A QuickAddProductID parameter takes precedence over the stored ProductID. That product
        ' is loaded with GetProductHeavy and, on the first load, added to the cart straight away
        ' further down.
        If Request.Params("QuickAddProductID") Is Nothing Then

            p = CatalogServices.Products.GetProductHeavy(ViewState("ProductID"), True)

        Else

            p = CatalogServices.Products.GetProductHeavy(Request.Params("QuickAddProductID"), True)

        End If

        ' A Nothing result and a product with an empty ID are both treated as a failed load: the
        ' same error is shown and the whole product container is hidden.
        If p Is Nothing Then
            msg.ShowError("The requested product could not be loaded")
            ProductPageContainer.Visible = False
        Else
            If p.ID = [String].Empty Then
                msg.ShowError("The requested product could not be loaded")
                ProductPageContainer.Visible = False
            Else
                '  check to see if product is inactive or does not exist
                Select Case p.Status

                    ' Inactive products are hidden behind a warning. Every other status goes on to
                    ' the inventory check.
                    Case TorriTra.IXNOTRO.Core.Catalog.ProductStatus.Inactive
                        msg.ShowWarning("The requested product could not be found or is inactive.")
                        ProductPageContainer.Visible = False

                    Case Else
                        ' Make sure product is in stock, etc
                        Select Case p.InventoryStatus
                            ' A NotAvailable inventory status hides the page the same way.
                            ' Backorder and OutOfStock products still render, and LoadProductInfo
                            ' adds the not-available notice for both.
                            Case ProductInventoryStatus.NotAvailable
                                msg.ShowWarning("This product is currently not available.")
                                ProductPageContainer.Visible = False
                            ' The pricing pipeline runs before anything reads prices. Every label,
                            ' grid row and cart line built later reads p.SitePrice after this
                            ' call.
                            Case Else
                                ' Run our product pricing pipeline
                                TorriTra.IXNOTRO.Core.Pipelines.ProductPricingPipeline.Run(p)

                                ' Amazon catalog item
                                If p.ProductTypeID = -100 Then
                                    ' The product page will always display an AmazonAssociates proxy buy/add to cart button. We wouldn't even display this link
                                    ' unless we are an authorized AmazonAssociates Web Services client and have a AmazonAssociate ID.
                                    ' we only want the user to add this item to the cart frmo the amazon page, otherwise reviews, ratings, wishlists,
                                    ' and other information might not transfer to amazon.
                                    btnAddButton.Visible = False
                                    WishListButton.Visible = False
                                    AmazonBuyLink.Text = ""

                                    ' LoadAmazonProduct fills the page from the Amazon cache and
                                    ' writes the buy link into AmazonBuyLink. It runs on every
                                    ' request, and no local property or choice controls are built
                                    ' for these products.
                                    Me.LoadAmazonProduct()
                                Else
                                    ' Local products clear the Amazon link. On the first load
                                    ' only, they either populate the labels or perform the quick
                                    ' add. QuickAddProduct with redirect True always ends in a
                                    ' redirect: to the cart, or back to this page when the product
                                    ' has choices.
                                    AmazonBuyLink.Text = ""

                                    If Not Page.IsPostBack Then
                                        If Request.Params("QuickAddProductID") Is Nothing Then
                                            Me.LoadProductInfo()
                                        Else
                                            ' QuickAddQty defaults to 1 when the parameter is
                                            ' absent. QuickAddProduct later raises any value below
                                            ' the product's minimum quantity to that minimum.
                                            Dim iQty As Integer = 1
                                            If Not Request.Params("QuickAddQty") Is Nothing Then
                                                iQty = Request.Params("QuickAddQty")
                                            End If
                                            Me.QuickAddProduct(Request.Params("QuickAddProductID"), iQty, True)
                                        End If
                                    End If

                                    ' Properties and choices are rebuilt on postbacks too. The
                                    ' choice controls are dynamic and must exist again, with the
                                    ' same IDs, before the click handlers look them up. ASP.NET
                                    ' then restores their posted selections.
                                    Me.LoadProductProperties()
                                    Me.LoadProductChoices()
                                End If

                        End Select
                End Select
            End If

            ' Runs whenever p is not Nothing, even for an empty ID or an inactive product, so the
            ' remembered category follows the last product requested.
            UpdateBreadCrumbTrail(p.ID)
        End If

    End Sub
    ''' <summary>
    ''' Keeps Session("LastCategoryID") pointing at a category that contains this product, for
    ''' btnContinue_Click. A remembered category is kept if the product belongs to it; otherwise the
    ''' first category row replaces it. Example: a product in categories 5 and 9 with 9 remembered
    ''' stays at 9, while a remembered 3 becomes 5. A product with no categories leaves the session
    ''' value as it was.
    ''' </summary>
    Private Sub UpdateBreadCrumbTrail(ByVal productID As String)

        Dim bOldCategoryID As Boolean = False
        Dim dtCategoryIDs As DataTable = CatalogServices.Products.GetCategories(productID)

        If Not (dtCategoryIDs Is Nothing) Then
            If dtCategoryIDs.Rows.Count > 0 Then
                If Session("LastCategoryID") Is Nothing Then
                    Session("LastCategoryID") = dtCategoryIDs.Rows(0).Item("ID")
                Else
                    For Each r As DataRow In dtCategoryIDs.Rows
                        If r.Item("ID") = Session("LastCategoryID") Then
                            bOldCategoryID = True
                            Exit For
                        End If
                    Next
                    If bOldCategoryID = False Then
                        Session("LastCategoryID") = dtCategoryIDs.Rows(0).Item("ID")
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the labels, price rows, meta tags, main image, zoom popup and volume pricing from p.
    ''' Page_Load calls it only on the first request; on postbacks these controls keep their values
    ''' through view state. Any exception is shown through msg instead of failing the page.
    ''' </summary>
    Public Sub LoadProductInfo()
        Try
            If Not p Is Nothing Then ' make sure we have a valid product here

                '  load mimimum purchase quantity and place into hidden field
                '--------------------------------------------------------------

                If p.MinimumQty > 0 Then
                    ' The quantity box starts at the product's minimum, or at 1 when no minimum is
                    ' set. The default entry therefore passes the minimum-quantity checks in the
                    ' add-to-cart routines.
                    inQty.Text = p.MinimumQty
                Else
                    inQty.Text = 1
                End If

                '  Load Description and Price
                '--------------------------------------------------------------
                lblName.Text = p.ProductName
                lblSKU.Text = p.ID
                ' A description made only of whitespace is shown as empty.
                If p.LongDescription.Trim.Length > 0 Then
                    lblDescription.Text = p.LongDescription
                Else
                    lblDescription.Text = ""
                End If


                ' Backorder and OutOfStock products put the product's not-available message in
                ' front of the description as its own paragraph. The label text is written to the
                ' page as HTML.
                If p.InventoryStatus = ProductInventoryStatus.Backorder Or _
                p.InventoryStatus = ProductInventoryStatus.OutOfStock Then

                    lblDescription.Text = "<p>" + p.InventoryNotAvailableMessage + "</p>" + lblDescription.Text

                End If


                ' Prices are formatted as currency in the request's current culture.
                lblListPrice.Text = String.Format("{0:c}", p.ListPrice)

                '  for products with choices, we process the prices for the choices the customer selects
                lblSitePrice.Text = String.Format("{0:c}", p.SitePrice) '  set this to lowest value then advertised

                ' The list-price and you-save rows appear only when the list price is above the
                ' site price. Example: list 25.00 and site 20.00 give a you-save of 5.00 and the
                ' SitePriceDiscounted class. Equal prices hide both rows and use the plain
                ' SitePrice class.
                If p.ListPrice > p.SitePrice Then
                    trListPrice.Visible = True
                    trYouSave.Visible = True
                    lblSitePrice.CssClass = "SitePriceDiscounted"
                    Dim youSave As Double = 0
                    youSave = p.ListPrice - p.SitePrice
                    lblYouSave.Text = String.Format("{0:c}", youSave)
                Else
                    trListPrice.Visible = False
                    trYouSave.Visible = False
                    lblSitePrice.CssClass = "SitePrice"
                End If
                '--------------------------------------------------------------

                '  Load corresponding meta data if it exists
                If p.MetaKeywords.Trim().Length > 0 Then
                    ' Product-level keywords, description and title replace the site defaults only
                    ' when they contain non-blank text. The page title falls back to the product
                    ' name.
                    Me.MetaKeywordsControl.Content = p.MetaKeywords
                End If
                If p.MetaDescription.Trim.Length > 0 Then
                    Me.MetaDescriptionControl.Content = p.MetaDescription
                End If
                If p.MetaTitle.Trim.Length > 0 Then
                    PageTitle = p.MetaTitle.Trim
                Else
                    PageTitle = p.ProductName
                End If

                '  Show the main product image if available
                MainImage.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetValidImage(p.ImageFileMedium)
                MainImage.AlternateText = p.ProductName
                '  Check for additional images which can be viewed by clicking the main image
                Dim dtAdditionalImages As DataTable
                ' Additional images decide whether clicking the main image opens the zoom popup.
                ' Only the first row's FileName is used to size the popup window.
                dtAdditionalImages = CatalogServices.Products.GetAdditionalImagesForProduct(p.ID)

                If Not dtAdditionalImages Is Nothing And dtAdditionalImages.Rows.Count > 0 Then
                    ZoomLink.Style.Add("CURSOR", "pointer")
                    Dim i As ImageHelper.ImageInfo
                    i = ImageHelper.GetImageInformation(dtAdditionalImages.Rows(0).Item("FileName"))
                    ' Each dimension gets 100 pixels of extra room and is then capped at 700 wide
                    ' and 600 high. Example: a 450×380 image opens a 550×480 window, and an
                    ' 800×700 image gives 900×800, which is capped to 700×600.
                    Dim nWidth As Integer = i.Width
                    Dim nHeight As Integer = i.Height
                    '  Increase width and height a bit to handle background graphics
                    nWidth = nWidth + 100
                    nHeight = nHeight + 100
                    If nWidth > 700 Then
                        nWidth = 700
                    End If
                    If nHeight > 600 Then
                        nHeight = 600
                    End If
                    ' The product ID is URL-encoded before it is placed in the popup URL inside
                    ' the JavaScript string. IDs with spaces or ampersands therefore reach
                    ' ZoomImage.aspx intact.
                    ZoomLink.Attributes.Add("onclick", "JavaScript:window.open('ZoomImage.aspx?productID=" + Server.UrlEncode(p.ID) + "','Images','width=" + nWidth.ToString + ", height=" + nHeight.ToString + ", menubar=no, scrollbars=yes, resizable=yes, status=no, toolbar=no')")
                    imgZoom.Visible = True
                Else
                    ' Without additional images, the pointer style is removed, the click does
                    ' nothing and the More Pictures image is hidden.
                    ZoomLink.Style.Clear()
                    ZoomLink.Attributes.Add("onclick", "JavaScript:void(0)")
                    imgZoom.Visible = False
                End If

                '  Product Volume Pricing Table
                '-------------------------------------------------------------
                LoadVolumePricingInfo(p.ID)

                ' Hide buttons, but leave qty if out of stock
                If p.InventoryStatus = ProductInventoryStatus.NotAvailable Or _
                p.InventoryStatus = ProductInventoryStatus.OutOfStock Then
                    ' Out-of-stock products keep the quantity box but lose the add button.
                    ' Page_Load never calls this method for a NotAvailable product, because it
                    ' hides the page for that status first.
                    btnAddButton.Visible = False
                End If

            Else
                msg.ShowError("Error Loading Product")
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the page from the cached Amazon item found by p.ID: Amazon's name, ASIN, prices and
    ''' images, but the local product's meta data and title. It disables the quantity box, hides the
    ''' volume-discount label, and replaces the description with an HTML list of whichever Amazon
    ''' attributes are present. A missing cache entry shows a warning and leaves the labels
    ''' unfilled.
    ''' </summary>
    Private Sub LoadAmazonProduct()

        Try
            If Not p Is Nothing Then ' make sure we have a valid product here

                ' Get the Amazon product
                Dim amazonProduct As AmazonProduct = AmazonCache.GetAmazonProduct(p.ID)

                If Not amazonProduct Is Nothing Then

                    '  load mimimum purchase quantity and place into hidden field
                    '--------------------------------------------------------------
                    If p.MinimumQty > 0 Then
                        inQty.Text = p.MinimumQty
                    Else
                        inQty.Text = 1
                    End If

                    '  Load Description and Price
                    '--------------------------------------------------------------
                    lblName.Text = amazonProduct.ProductName
                    lblSKU.Text = amazonProduct.Asin
                    lblListPrice.Text = String.Format("{0:c}", amazonProduct.ListPrice)
                    lblSitePrice.Text = String.Format("{0:c}", amazonProduct.OurPrice)
                    ' Uses the same list-versus-site rule as local products, with Amazon's
                    ' OurPrice as the site price.
                    If amazonProduct.ListPrice > amazonProduct.OurPrice Then
                        trListPrice.Visible = True
                        trYouSave.Visible = True
                        lblSitePrice.CssClass = "SitePriceDiscounted"
                        Dim youSave As Double = 0
                        youSave = amazonProduct.ListPrice - amazonProduct.OurPrice
                        lblYouSave.Text = String.Format("{0:c}", youSave)
                    Else
                        trListPrice.Visible = False
                        trYouSave.Visible = False
                        lblSitePrice.CssClass = "SitePrice"
                    End If
                    '--------------------------------------------------------------

                    '  Load corresponding meta data if it exists
                    If p.MetaKeywords.Trim.Length > 0 Then
                        Me.MetaKeywordsControl.Content = p.MetaKeywords
                    End If
                    If p.MetaDescription.Trim.Length > 0 Then
                        Me.MetaDescriptionControl.Content = p.MetaDescription
                    End If
                    If p.MetaTitle.Trim.Length > 0 Then
                        PageTitle = p.MetaTitle.Trim
                    Else
                        PageTitle = p.ProductName
                    End If

                    '  Show the main product image if available
                    MainImage.ImageUrl = amazonProduct.ImageURLMedium
                    MainImage.AlternateText = amazonProduct.ProductName

                    ' Amazon items get a fixed 600×500 zoom window whenever a large image URL
                    ' exists. No size is computed and no pointer style is added.
                    If amazonProduct.ImageURLLarge.Length > 0 Then
                        ZoomLink.Style.Clear()
                        Dim nWidth As Integer = 600
                        Dim nHeight As Integer = 500
                        ZoomLink.Attributes.Add("onclick", "JavaScript:window.open('ZoomImage.aspx?productID=" + Server.UrlEncode(p.ID) + "','Images','width=" + nWidth.ToString + ", height=" + nHeight.ToString + ", menubar=no, scrollbars=yes, resizable=yes, status=no, toolbar=no')")
                        imgZoom.Visible = True
                    Else
                        ZoomLink.Style.Clear()
                        ZoomLink.Attributes.Add("onclick", "JavaScript:void(0)")
                        imgZoom.Visible = False
                    End If

                    ' The buy link is built from the configured associate ID. Page_Load has
                    ' already hidden both the add-to-cart and wish-list buttons for these items.
                    AmazonBuyLink.Text = amazonProduct.GetQuickBuyLink(WebAppSettings.AmazonAssociateID)

                    Me.inQty.Enabled = False
                    Me.lblVolumeDiscounts.Visible = False

                    ' Each attribute becomes a list item only when it is not Nothing, so missing
                    ' data leaves no empty label. The finished list replaces lblDescription.
                    Dim sb As StringBuilder
                    sb = New StringBuilder
                    sb.Append("<ul>")

                    If Not amazonProduct.AverageCustomerRating Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Average Customer Rating: </span>")
                        sb.Append("<img src=""")
                        ' Ratings are rounded up before a star image is picked: 3.2 becomes 4 and
                        ' selects Stars4.gif. Only results 1 through 5 append an image name.
                        Dim rating As Double = Math.Ceiling(amazonProduct.AverageCustomerRating)
                        If rating = 1 Then
                            sb.Append(ImageHelper.GetThemedButton("Stars1.gif"))
                        ElseIf rating = 2 Then
                            sb.Append(ImageHelper.GetThemedButton("Stars2.gif"))
                        ElseIf rating = 3 Then
                            sb.Append(ImageHelper.GetThemedButton("Stars3.gif"))
                        ElseIf rating = 4 Then
                            sb.Append(ImageHelper.GetThemedButton("Stars4.gif"))
                        ElseIf rating = 5 Then
                            sb.Append(ImageHelper.GetThemedButton("Stars5.gif"))
                        End If

                        sb.Append(""" border=""0"">")
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.TotalCustomerRating Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Total Customer Rating: </span>")
                        sb.Append(amazonProduct.TotalCustomerRating)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Availability Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Availability: </span>")
                        sb.Append(amazonProduct.Availability)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.ISBN Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">ISBN: </span>")
                        sb.Append(amazonProduct.ISBN)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.UPC Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">UPC: </span>")
                        sb.Append(amazonProduct.UPC)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Media Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Media: </span>")
                        sb.Append(amazonProduct.Media)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Manufacturer Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Manufacturer: </span>")
                        sb.Append(amazonProduct.Manufacturer)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Publisher Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Publisher: </span>")
                        sb.Append(amazonProduct.Publisher)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.SalesRank Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Sales Rank: </span>")
                        sb.Append(amazonProduct.SalesRank)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.ReleaseDate Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Release Date: </span>")
                        sb.Append(amazonProduct.ReleaseDate)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.TheatricalReleaseDate Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Theatrical Release Date: </span>")
                        sb.Append(amazonProduct.TheatricalReleaseDate)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.ReadingLevel Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Reading Level: </span>")
                        sb.Append(amazonProduct.ReadingLevel)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.MpaaRating Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Mpaa Rating: </span>")
                        sb.Append(amazonProduct.MpaaRating)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.EsrbRating Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Esrb Rating: </span>")
                        sb.Append(amazonProduct.EsrbRating)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Distributor Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Distributor: </span>")
                        sb.Append(amazonProduct.Distributor)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.AgeGroup Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Age Group: </span>")
                        sb.Append(amazonProduct.AgeGroup)
                        sb.Append("</li>")
                    End If

                    If Not amazonProduct.Encoding Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Encoding: </span>")
                        sb.Append(amazonProduct.Encoding)
                        sb.Append("</li>")
                    End If

                    ' Separate counters serve the list loops below; the Directors loop reuses i
                    ' once Features has finished with it.
                    Dim i, j, k, l, m As Integer

                    ' List-valued attributes become a nested list inside their own item, one entry
                    ' per array element. An empty array still writes the label and an empty nested
                    ' list.
                    If Not amazonProduct.Features Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Features: </span>")
                        sb.Append("<ul>")
                        For i = 0 To amazonProduct.Features.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Features(i))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    If Not amazonProduct.Platforms Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Platforms: </span>")
                        sb.Append("<ul>")
                        For j = 0 To amazonProduct.Platforms.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Platforms(j))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    If Not amazonProduct.Artists Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Artists: </span>")
                        sb.Append("<ul>")
                        For l = 0 To amazonProduct.Artists.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Artists(l))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    If Not amazonProduct.Authors Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Authors: </span>")
                        sb.Append("<ul>")
                        For k = 0 To amazonProduct.Authors.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Authors(k))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    If Not amazonProduct.Directors Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Directors: </span>")
                        sb.Append("<ul>")
                        For i = 0 To amazonProduct.Directors.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Directors(i))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    If Not amazonProduct.Starring Is Nothing Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Starring: </span>")
                        sb.Append("<ul>")
                        For m = 0 To amazonProduct.Starring.Length - 1
                            sb.Append("<li>")
                            sb.Append(amazonProduct.Starring(m))
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    ' Tracks are gated by HasTracks rather than a null test, and each entry reads
                    ' as the track name followed by "by" and the artist.
                    If amazonProduct.HasTracks Then
                        sb.Append("<li><span class=""ProductPropertyLabel"">Tracks: </span>")
                        sb.Append("<ul>")
                        Dim track As AmazonTrack
                        For Each track In amazonProduct.Tracks
                            sb.Append("<li>")
                            sb.Append(track.TrackName & " by " & track.ByArtist)
                            sb.Append("</li>")
                        Next
                        sb.Append("</ul></li>")
                    End If

                    sb.Append("</ul>")

                    Me.lblDescription.Text = sb.ToString

                    sb = Nothing

                Else
                    msg.ShowWarning("Could not load Amazon product information")
                End If

            Else
                msg.ShowError("Error Loading Product")
            End If

        Catch ex As Exception

            msg.ShowException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Binds the first table of the volume-discount data set to the grid. The panel is hidden first
    ''' and shown only when that table has rows, so a null set, a set with no tables or an empty
    ''' table leave it hidden.
    ''' </summary>
    Public Sub LoadVolumePricingInfo(ByVal productID As String)

        Dim ds As DataSet

        ' setting the panel to invisible initially
        pnlVolumeDiscounts.Visible = False

        ds = CatalogServices.ProductVolumeDiscounts.GetForProduct(productID)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    pnlVolumeDiscounts.Visible = True
                    dgVolumeDiscounts.DataSource = ds.Tables(0)
                    dgVolumeDiscounts.DataBind()
                End If
            End If
        End If

        ds = Nothing

    End Sub
    ''' <summary>
    ''' Rebuilds the bullet list of properties flagged DisplayOnSite, fetching each stored value
    ''' through GetPropertyValue and formatting it by property type. Properties not shown here are
    ''' not dropped: the add-to-cart routines copy them into the order item's extra information
    ''' instead.
    ''' </summary>
    Private Sub LoadProductProperties()

        ' Load Properties
        lstProperties.InnerHtml = ""
        If Not p Is Nothing Then

            Dim i As Integer
            For i = 0 To p.Properties.Length - 1

                If p.Properties(i).DisplayOnSite Then

                    Select Case p.Properties(i).TypeCode

                        Case Catalog.ProductPropertyType.Currency

                            ' Currency values are formatted with the culture named by the
                            ' property's CultureCode, whatever the page's own culture. Example:
                            ' en-GB with a stored value of 12.5 shows £12.50.
                            Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(p.Properties(i).CultureCode)

                            If Not ci Is Nothing Then
                                Me.AddPropertyRow(p.Properties(i).DisplayName, String.Format(ci, "{0:c}", Double.Parse(CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID))))
                            Else
                                Me.AddPropertyRow(p.Properties(i).DisplayName, String.Format("{0:c}", Double.Parse(CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID))))
                            End If

                        Case Catalog.ProductPropertyType.DateTime

                            Dim dt As DateTime = New DateTime
                            ' Date values are parsed as en-US text, so month-first stored text
                            ' reads the same on any server culture. They are then shown as a short
                            ' date in the request's culture.
                            dt = DateTime.Parse(CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID), System.Globalization.CultureInfo.CreateSpecificCulture("en-US"))
                            Me.AddPropertyRow(p.Properties(i).DisplayName, String.Format("{0:d}", dt))
                            dt = Nothing


                        Case Catalog.ProductPropertyType.OptionsList

                            ' The stored value of an options-list property is a choice id, and the
                            ' loop maps it to that choice's name. When no choice matches, the
                            ' value stays blank and AddPropertyRow drops the row.
                            Dim dt As DataTable = CatalogServices.ProductProperties.GetChoices(p.Properties(i).ID)
                            Dim value As String = ""
                            Dim j As Integer
                            For j = 0 To dt.Rows.Count - 1
                                If dt.Rows(j)("id") = CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID) Then
                                    value = dt.Rows(j)("ChoiceName")
                                End If
                            Next
                            Me.AddPropertyRow(p.Properties(i).DisplayName, value)

                        Case Catalog.ProductPropertyType.ShortText

                            Me.AddPropertyRow(p.Properties(i).DisplayName, CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID))

                    End Select

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Appends a label/value item to lstProperties and skips blank or whitespace-only values. Both
    ''' strings are inserted as raw HTML.
    ''' </summary>
    Private Sub AddPropertyRow(ByVal propertyName As String, ByVal propertyValue As String)

        If propertyValue.Trim.Length > 0 Then
            lstProperties.InnerHtml += "<li><span class=""ProductPropertyLabel"">" & propertyName & "</span>&nbsp;"
            lstProperties.InnerHtml += "<span class=""ProductProperty"">" & propertyValue & "</span></li>"
        End If

    End Sub

    ''' <summary>
    ''' Restores the visibility of the price and quantity labels that the grid path may hide, clears
    ''' tblOptions and picks a layout. In either grid mode, the grid is built when the product has
    ''' at least one OptionsList, RadioButtonList or FreeForm choice; otherwise individual fields
    ''' are used. A product without choices gets an empty options table.
    ''' </summary>
    Private Sub LoadProductChoices()

        Me.inQty.Visible = True
        Me.lblSitePrice.Visible = True
        Me.lblSitePriceName.Visible = True
        Me.lblYouSave.Visible = True
        Me.lblYouSaveLabel.Visible = True
        Me.lblQuantity.Visible = True 'made visible: after entering quantities beyond the pricing tier quantities and clicking the add to cart button, the validation message broke the layout
        Me.lblListPrice.Visible = True
        Me.lblListPriceName.Visible = True
        tblOptions.Rows.Clear()

        If Not p Is Nothing AndAlso Not p.Choices Is Nothing AndAlso p.Choices.Length > 0 Then
            Dim hasNonGrids As Boolean = False
            Dim k As Integer
            For k = 0 To p.Choices.Length - 1 ' for testing whether or not choices fields exist
                If p.Choices(k).TypeCode = Catalog.ProductChoiceType.OptionsList Or _
                    p.Choices(k).TypeCode = Catalog.ProductChoiceType.RadioButtonList Or _
                    p.Choices(k).TypeCode = Catalog.ProductChoiceType.FreeForm Then
                    hasNonGrids = True
                    Exit For
                End If
            Next

            Select Case p.VariantDisplay
                Case VariantDisplayMode.GridByRows, VariantDisplayMode.GridByColumns
                    If hasNonGrids Then
                        Me.LoadProductChoices_Grid()
                    Else
                        Me.LoadProductChoices_IndividualFields()
                    End If

                Case VariantDisplayMode.IndividualFields

                    Me.LoadProductChoices_IndividualFields()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Creates one labelled row in tblOptions per choice. Each control's ID is "Choice" plus the
    ''' choice ID. AddToCart_IndividualFields, AddToCart_InventoryKey and AddAccessories find the
    ''' controls by that same ID, so the prefix must match in every place.
    ''' </summary>
    Private Sub LoadProductChoices_IndividualFields()

        Dim i As Integer
        For i = 0 To p.Choices.Length - 1
            ' display variant info here
            Dim c As Catalog.ProductChoice = p.Choices(i)

            Select Case p.Choices(i).TypeCode

                Case Catalog.ProductChoiceType.FreeForm
                    ' Free-form choices become a text box sized by TextRows and TextColumns, and
                    ' more than one row switches it to multi-line. An Html value of exactly
                    ' "REQUIRED" attaches a required validator that shows * beside the box and
                    ' sends its message to the validation summary.
                    Dim t As TextBox = New TorriTra.WebControls.UnindentedTextBox
                    t.ID = "Choice" & c.ID
                    t.Rows = c.TextRows
                    t.Columns = c.TextColumns

                    If c.TextRows > 1 Then
                        t.TextMode = TextBoxMode.MultiLine
                    Else
                        t.TextMode = TextBoxMode.SingleLine
                    End If

                    If c.Html = "REQUIRED" Then
                        Dim valReq As RequiredFieldValidator = New RequiredFieldValidator
                        valReq.ControlToValidate = t.ID
                        valReq.Display = ValidatorDisplay.Static
                        valReq.ErrorMessage = c.DisplayName & " is required"
                        valReq.Text = "*"
                        Me.AddChoiceRow(c.DisplayName, New WebControl() {t, valReq})

                    Else
                        Me.AddChoiceRow(c.DisplayName, New WebControl() {t})

                    End If

                    t = Nothing

                Case Catalog.ProductChoiceType.OptionsList

                    Dim d As DropDownList = New DropDownList
                    Dim j As Integer

                    d.ID = "Choice" & c.ID
                    For j = 0 To c.Items.Length - 1
                        Dim li As ListItem = New ListItem
                        li.Text = c.Items(j).DisplayText

                        ' If its not a blank choice, append its price
                        If Not c.Items(j).NullItem Then

                            ' Price adjustments are shown with an explicit sign; null items and
                            ' zero adjustments show no price. Example: +2.50 gives "Large +$2.50"
                            ' under an en-US culture. Math.Abs keeps -1.00 as "Small -$1.00"
                            ' rather than the negative currency format.
                            If c.Items(j).PriceAdjustment > 0 Then
                                li.Text += " +" + String.Format("{0:c}", c.Items(j).PriceAdjustment)
                            ElseIf c.Items(j).PriceAdjustment < 0 Then
                                li.Text += " -" + String.Format("{0:c}", Math.Abs(c.Items(j).PriceAdjustment))
                            End If

                        End If

                        ' The item value is the choice item ID, which the add-to-cart code
                        ' converts back with CDbl to match the selection.
                        li.Value = c.Items(j).ID
                        If c.Items(j).Selected Then
                            li.Selected = True
                        End If
                        d.Items.Add(li)
                        li = Nothing

                    Next

                    Me.AddChoiceRow(c.DisplayName, New WebControl() {d})
                    d = Nothing

                Case Catalog.ProductChoiceType.RadioButtonList
                    Dim r As RadioButtonList = New RadioButtonList
                    Dim j As Integer

                    r.ID = "Choice" & c.ID
                    r.RepeatColumns = c.TextColumns '  reuse colum setting from Free Form
                    r.CssClass = "Formlabel"
                    r.RepeatDirection = RepeatDirection.Vertical

                    For j = 0 To c.Items.Length - 1
                        Dim li As ListItem = New ListItem

                        ' An item image is written as an inline img tag in front of the item text.
                        If c.Items(j).ImageURL.Trim.Length > 0 Then
                            li.Text = "<img src=""" & c.Items(j).ImageURL & """ border=""0"">" & c.Items(j).DisplayText
                        Else
                            li.Text = c.Items(j).DisplayText
                        End If

                        If Not c.Items(j).NullItem Then
                            If c.Items(j).PriceAdjustment > 0 Then
                                li.Text += " +" + String.Format("{0:c}", c.Items(j).PriceAdjustment)
                            ElseIf c.Items(j).PriceAdjustment < 0 Then
                                li.Text += " -" + String.Format("{0:c}", Math.Abs(c.Items(j).PriceAdjustment))
                            End If
                        End If

                        li.Value = c.Items(j).ID
                        If c.Items(j).Selected Then
                            li.Selected = True
                        End If
                        r.Items.Add(li)
                        li = Nothing

                    Next

                    Me.AddChoiceRow(c.DisplayName, New WebControl() {r})
                    r = Nothing

                ' Label choices show the choice's Html as text and take no input.
                Case Catalog.ProductChoiceType.LabelText

                    Dim lbl As Label = New Label
                    lbl.ID = "Choice" & c.ID
                    lbl.Text = c.Html
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {lbl})
                    lbl = Nothing


                ' Accessory-type choice: each item's DisplayValue is a product ID. That product is
                ' looked up and listed only when it is Available or on Backorder, and its own
                ' SitePrice is shown instead of a price adjustment. The p declared here hides the
                ' page's product field for the rest of this loop body, while c still comes from
                ' the page's product.
                Case Catalog.ProductChoiceType.CheckList2

                    Dim r As CheckBoxList = New CheckBoxList
                    Dim j As Integer

                    r.ID = "Choice" & c.ID
                    r.RepeatColumns = c.TextColumns '  reuse colum setting from Free Form
                    r.CssClass = "Formlabel"
                    r.RepeatDirection = RepeatDirection.Vertical

                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem
                                If c.Items(j).ImageURL.Trim.Length > 0 Then
                                    li.Text = "<img src=""" & c.Items(j).ImageURL & """ border=""0"">" & c.Items(j).DisplayText
                                Else
                                    li.Text = c.Items(j).DisplayText
                                End If
                                If Not c.Items(j).NullItem Then
                                    li.Text += " " & String.Format("{0:c}", p.SitePrice)
                                End If
                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                r.Items.Add(li)
                                li = Nothing
                            End If
                        End If

                    Next

                    Me.AddChoiceRow(c.DisplayName, New WebControl() {r})
                    r = Nothing

                ' The same accessory rules as the check list, shown as a drop-down; items whose
                ' product is missing or unavailable are left out.
                Case Catalog.ProductChoiceType.ComboBox2

                    Dim d As DropDownList = New DropDownList
                    Dim j As Integer

                    d.ID = "Choice" & c.ID
                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem
                                li.Text = c.Items(j).DisplayText

                                ' If its not a blank choice, append its price
                                If Not c.Items(j).NullItem Then
                                    li.Text += " " + String.Format("{0:c}", p.SitePrice)
                                End If
                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                d.Items.Add(li)
                                li = Nothing
                            End If
                        End If
                    Next
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {d})
                    d = Nothing

                ' The same accessory rules again, shown as a radio list with optional item images.
                Case Catalog.ProductChoiceType.RadioButtonList2

                    Dim r As RadioButtonList = New RadioButtonList
                    Dim j As Integer

                    r.ID = "Choice" & c.ID
                    r.RepeatColumns = c.TextColumns '  reuse colum setting from Free Form
                    r.CssClass = "Formlabel"
                    r.RepeatDirection = RepeatDirection.Vertical

                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem

                                If c.Items(j).ImageURL.Trim.Length > 0 Then
                                    li.Text = "<img src=""" & c.Items(j).ImageURL & """ border=""0"">" & c.Items(j).DisplayText
                                Else
                                    li.Text = c.Items(j).DisplayText
                                End If

                                If Not c.Items(j).NullItem Then
                                    li.Text += " " + String.Format("{0:c}", p.SitePrice)
                                End If

                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                r.Items.Add(li)
                                li = Nothing
                            End If
                        End If
                    Next
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {r})
                    r = Nothing

            End Select
            c = Nothing
        Next

    End Sub
    ''' <summary>
    ''' Lays out the list-type choices as a grid of every combination, one row per variant with its
    ''' own price, so the single price labels are hidden. Non-grid choices go into tblOptions first,
    ''' and the grid table is then appended as a final row spanning both columns.
    ''' </summary>
    Private Sub LoadProductChoices_Grid()

        ' remove the sale & list price because they change based on choices
        Me.lblSitePrice.Visible = False
        Me.lblSitePriceName.Visible = False
        Me.lblYouSave.Visible = False
        Me.lblYouSaveLabel.Visible = False
        Me.lblListPrice.Visible = False
        Me.lblListPriceName.Visible = False


        ' Load the non-grid product options (if any) into the exisitng tblOptions table
        LoadProductChoices_NonGridChoices()

        ' Create a new table and load it with the Grid choice options
        Dim tblGrid As Table = New Table
        tblGrid.CellPadding = 3
        tblGrid.CellSpacing = 0
        tblGrid.BorderStyle = BorderStyle.None
        tblGrid.GridLines = GridLines.None
        ' AddToCart_SingleGrid and AddToCart_MultipleGrid look the grid up by this ID through
        ' tblOptions.FindControl, so renaming it breaks both.
        tblGrid.ID = "tblGrid"
        ' View state is off for the grid and most of its cells. The radio buttons and quantity
        ' boxes still receive their posted values, because ASP.NET loads posted form data
        ' separately from view state.
        tblGrid.EnableViewState = False

        ' Add the grid header row
        Me.LoadProductChoices_AddGridHeader(tblGrid)

        ' Calculate and add each variant row
        Me.AddVariants(tblGrid)

        ' add the new table to the existing tblOptions table
        Dim tr As New TableRow
        Dim tc As New TableCell
        tc.EnableViewState = False
        tc.ColumnSpan = 2
        tc.Controls.Add(tblGrid)
        tr.Cells.Add(tc)
        tblOptions.Rows.Add(tr)

    End Sub

    ''' <summary>
    ''' Builds the tblOptions rows for choices that are not grid columns: free-form, label and the
    ''' three accessory types. OptionsList and RadioButtonList choices are left out here because
    ''' they become grid columns.
    ''' </summary>
    Private Sub LoadProductChoices_NonGridChoices()

        Dim i As Integer
        For i = 0 To p.Choices.Length - 1
            ' only load Non-Grid choice types
            Dim c As Catalog.ProductChoice = p.Choices(i)

            Select Case p.Choices(i).TypeCode

                Case Catalog.ProductChoiceType.FreeForm
                    Dim t As TextBox = New TorriTra.WebControls.UnindentedTextBox
                    t.ID = "Choice" & c.ID
                    t.Rows = c.TextRows
                    t.Columns = c.TextColumns

                    If c.TextRows > 1 Then
                        t.TextMode = TextBoxMode.MultiLine
                    Else
                        t.TextMode = TextBoxMode.SingleLine
                    End If

                    If c.Html = "REQUIRED" Then
                        Dim valReq As RequiredFieldValidator = New RequiredFieldValidator
                        valReq.ControlToValidate = t.ID
                        valReq.Display = ValidatorDisplay.Static
                        valReq.ErrorMessage = c.DisplayName & " is required"
                        valReq.Text = "*"
                        Me.AddChoiceRow(c.DisplayName, New WebControl() {t, valReq})

                    Else
                        Me.AddChoiceRow(c.DisplayName, New WebControl() {t})

                    End If

                    t = Nothing

                Case Catalog.ProductChoiceType.LabelText
                    Dim lbl As Label = New Label
                    lbl.ID = "Choice" & c.ID
                    lbl.Text = c.Html
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {lbl})
                    lbl = Nothing


                Case Catalog.ProductChoiceType.CheckList2

                    Dim r As CheckBoxList = New CheckBoxList
                    Dim j As Integer

                    r.ID = "Choice" & c.ID
                    r.RepeatColumns = c.TextColumns '  reuse colum setting from Free Form
                    r.CssClass = "Formlabel"
                    r.RepeatDirection = RepeatDirection.Vertical

                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem
                                If c.Items(j).ImageURL.Trim.Length > 0 Then
                                    li.Text = "<img src=""" & c.Items(j).ImageURL & """ border=""0"">" & c.Items(j).DisplayText
                                Else
                                    li.Text = c.Items(j).DisplayText
                                End If
                                If Not c.Items(j).NullItem Then
                                    li.Text += " " & String.Format("{0:c}", p.SitePrice)
                                End If
                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                r.Items.Add(li)
                                li = Nothing
                            End If
                        End If
                    Next
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {r})
                    r = Nothing

                Case Catalog.ProductChoiceType.ComboBox2
                    Dim d As DropDownList = New DropDownList
                    Dim j As Integer

                    d.ID = "Choice" & c.ID
                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem
                                li.Text = c.Items(j).DisplayText

                                ' If its not a blank choice, append its price
                                If Not c.Items(j).NullItem Then
                                    li.Text += " " + String.Format("{0:c}", p.SitePrice)
                                End If
                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                d.Items.Add(li)
                                li = Nothing
                            End If
                        End If
                    Next
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {d})
                    d = Nothing

                Case Catalog.ProductChoiceType.RadioButtonList2
                    Dim r As RadioButtonList = New RadioButtonList
                    Dim j As Integer

                    r.ID = "Choice" & c.ID
                    r.RepeatColumns = c.TextColumns '  reuse colum setting from Free Form
                    r.CssClass = "Formlabel"
                    r.RepeatDirection = RepeatDirection.Vertical

                    For j = 0 To c.Items.Length - 1
                        Dim p As Product = New Product
                        p = CatalogServices.Products.GetProduct(c.Items(j).DisplayValue)

                        If Not p Is Nothing Then
                            If p.InventoryStatus = Catalog.ProductInventoryStatus.Available Or p.InventoryStatus = Catalog.ProductInventoryStatus.Backorder Then
                                Dim li As ListItem = New ListItem

                                If c.Items(j).ImageURL.Trim.Length > 0 Then
                                    li.Text = "<img src=""" & c.Items(j).ImageURL & """ border=""0"">" & c.Items(j).DisplayText
                                Else
                                    li.Text = c.Items(j).DisplayText
                                End If

                                If Not c.Items(j).NullItem Then
                                    li.Text += " " + String.Format("{0:c}", p.SitePrice)
                                End If

                                li.Value = c.Items(j).ID
                                If c.Items(j).Selected Then
                                    li.Selected = True
                                End If
                                r.Items.Add(li)
                                li = Nothing
                            End If
                        End If
                    Next
                    Me.AddChoiceRow(c.DisplayName, New WebControl() {r})
                    r = Nothing

            End Select
            c = Nothing
        Next

    End Sub
    ''' <summary>
    ''' Writes the header row in the column order AddRowToTable uses for data rows. That order is: a
    ''' blank radio column in GridByRows mode, one column per OptionsList or RadioButtonList choice
    ''' in choice order, Site Price, and a Qty column in GridByColumns mode. The header cells hold
    ''' text only, which is why the add-to-cart loops skip this row.
    ''' </summary>
    Private Sub LoadProductChoices_AddGridHeader(ByRef t As Table)

        Dim tr As New TableRow

        If p.VariantDisplay = VariantDisplayMode.GridByRows Then
            Dim tcRadio As New TableCell
            tcRadio.EnableViewState = False
            tcRadio.CssClass = "Header"
            tcRadio.Text = "&nbsp;"
            tr.Cells.Add(tcRadio)
            tcRadio = Nothing
        End If

        Dim i As Integer
        For i = 0 To p.Choices.Length - 1
            If p.Choices(i).TypeCode = Catalog.ProductChoiceType.OptionsList Or _
                p.Choices(i).TypeCode = Catalog.ProductChoiceType.RadioButtonList Then
                Dim tc As New TableCell
                tc.EnableViewState = False
                tc.CssClass = "Header"
                tc.Text = p.Choices(i).DisplayName
                tr.Cells.Add(tc)
                tc = Nothing
            End If
        Next

        Dim tcPrice As New TableCell
        tcPrice.EnableViewState = False
        tcPrice.CssClass = "Header"
        tcPrice.Text = "Site Price"
        tr.Cells.Add(tcPrice)
        tcPrice = Nothing

        If p.VariantDisplay = VariantDisplayMode.GridByColumns Then

            Me.inQty.Visible = False ' hide the default inQty field; make sure you add one in the grid
            Me.lblQuantity.Visible = False ' hide the default inQty label; make sure you add one in the grid

            Dim tcQty As New TableCell
            tcQty.EnableViewState = False
            tcQty.CssClass = "Header"
            tcQty.Text = "Qty"
            tr.Cells.Add(tcQty)
            tcQty = Nothing
        End If

        t.Rows.Add(tr)
        tr = Nothing

    End Sub
    ''' <summary>
    ''' Maps grid positions to choice indexes and starts the recursive expansion. Keys 0..n-1 in
    ''' variantHash hold the p.Choices index of each OptionsList or RadioButtonList choice in order;
    ''' for choices [FreeForm, Size, Color] the map is {0→1, 1→2}. The three scratch arrays get one
    ''' slot per grid column.
    ''' </summary>
    Private Sub AddVariants(ByRef t As Table)

        If Not p Is Nothing AndAlso Not p.Choices Is Nothing AndAlso p.Choices.Length > 0 Then

            '  setting up temporary variables
            Dim currentChoices() As String
            Dim currentIndexes() As Integer
            Dim currentAdjustments() As Double

            '  starting with the first stage, cycle through all variant fields of the given type
            '  create a variant for each value selected

            Dim totalVariants As Integer = 0
            Dim variantHash As New Hashtable

            ' Adding the Choices to the variant hash
            Dim i As Integer
            For i = 0 To p.Choices.Length - 1
                If p.Choices(i).TypeCode = Catalog.ProductChoiceType.OptionsList Or _
                    p.Choices(i).TypeCode = Catalog.ProductChoiceType.RadioButtonList Then
                    ' Using the current Count as the next key gives consecutive keys from 0, which
                    ' ProcessChoices looks up by depth.
                    variantHash.Add(variantHash.Count, i)
                End If
            Next

            '  resizing all the tempora variables to fit the number of options in the grid
            ReDim currentChoices(variantHash.Count - 1)
            ReDim currentIndexes(variantHash.Count - 1)
            ReDim currentAdjustments(variantHash.Count - 1)

            '  start the recursive process of setting up the variants for the grid
            Me.ProcessChoices(0, p, variantHash, t, currentChoices, currentIndexes, totalVariants, currentAdjustments)

        End If

    End Sub
    ''' <summary>
    ''' Depth-first walk over the grid choices. At depth currentIndex it tries each non-null item of
    ''' that choice and records its text, ID and price adjustment in that slot. It then recurses to
    ''' the next choice, or emits a row at the last one. Example: Size {S, M} and Color {Red, Blue}
    ''' give S/Red, S/Blue, M/Red, M/Blue, numbered 1 to 4 through the ByRef totalRows. Earlier
    ''' slots stay set while later ones are overwritten, so each row sees its full combination.
    ''' </summary>
    Private Sub ProcessChoices(ByVal currentIndex As Integer, ByVal p As Catalog.Product, ByRef variants As Hashtable, ByRef t As Table, ByRef currentValues As String(), ByRef currentIndexes As Integer(), ByRef totalRows As Integer, ByRef priceAdjustments As Double())

        Dim i As Integer
        For i = 0 To p.Choices(CType(variants.Item(currentIndex), Integer)).Items.Length - 1
            ' Null (blank) items never become grid rows.
            If Not p.Choices(CType(variants.Item(currentIndex), Integer)).Items(i).NullItem Then
                ' With no grid choices the arrays are empty, and this check ends the loop before
                ' any slot is written or row emitted.
                If currentValues.Length < 1 OrElse currentIndexes.Length < 1 OrElse priceAdjustments.Length < 1 Then
                    Exit For
                End If

                If (currentIndex < currentValues.Length) Then
                    currentValues(currentIndex) = p.Choices(CType(variants.Item(currentIndex), Integer)).Items(i).DisplayText
                End If

                If (currentIndex < currentIndexes.Length) Then
                    currentIndexes(currentIndex) = p.Choices(CType(variants.Item(currentIndex), Integer)).Items(i).ID
                End If

                If (currentIndex < priceAdjustments.Length) Then
                    priceAdjustments(currentIndex) = System.Convert.ToDouble(p.Choices(CType(variants.Item(currentIndex), Integer)).Items(i).PriceAdjustment)
                End If

                If currentIndex = variants.Count - 1 Then
                    totalRows = totalRows + 1
                    Me.AddRowToTable(t, currentValues, currentIndexes, totalRows, priceAdjustments)
                Else
                    Me.ProcessChoices(currentIndex + 1, p, variants, t, currentValues, currentIndexes, totalRows, priceAdjustments)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends one variant row, using the Item class for odd row numbers and AlternateItem for even
    ''' ones. The row's item IDs become an inventory key, which decides stock and is built into the
    ''' control IDs. Unavailable variants get a blank cell instead of a radio button or quantity
    ''' box, so they cannot be picked.
    ''' </summary>
    Private Sub AddRowToTable(ByRef t As Table, ByRef values As String(), ByRef indexes As Integer(), ByVal totalRows As Integer, ByRef prices As Double())
        Dim itemCss As String = ""
        If totalRows Mod 2 = 0 Then
            itemCss = "AlternateItem"
        Else
            itemCss = "Item"
        End If

        Dim availableInventory As Boolean = True
        ' inventoryKey holds the inventory key generated from this row's item IDs. It is appended to
        ' the radio and quantity control IDs below, and the add-to-cart methods strip the prefix
        ' off again to recover it.
        Dim inventoryKey As String = CatalogServices.ProductChoices.GenerateInventoryKeyForItemIDs(indexes)
        ' Stock is checked for a quantity of 1. The literal is passed to the ByRef parameter, so
        ' any capping it does has no effect here.
        availableInventory = Me.IsInventoryKeyInStock(inventoryKey, 1)
        ' Stock limits apply only when inventory is enabled and the product's not-available status
        ' is OutOfStock or NotAvailable; otherwise every variant stays selectable. Under those
        ' limits, a variant without a matching inventory key is unavailable. So is one whose
        ' quantity is at or below the low-stock notice, for example 2 on hand with a notice of 2.
        If Not WebAppSettings.DisableInventory And (p.InventoryNotAvailableStatus = ProductInventoryStatus.OutOfStock Or p.InventoryNotAvailableStatus = ProductInventoryStatus.NotAvailable) Then
            Dim key As Catalog.ProductInventoryKey, i As Integer
            For i = 0 To p.InventoryKeys.Length - 1
                If p.InventoryKeys(i).InventoryKey = inventoryKey Then
                    key = p.InventoryKeys(i)
                    Exit For
                End If
            Next

            If Not key Is Nothing Then
                ' available qty less than or equal to x variance is not valid.
                If key.Qty <= p.InventoryLowStockNotice Then
                    availableInventory = False
                End If
            Else
                ' we don't have a valid inventory key
                availableInventory = False
            End If


        End If

        ' now add a row for each variant
        Dim tr As New TableRow

        If p.VariantDisplay = VariantDisplayMode.GridByRows Then
            Dim tcRadio As New TableCell
            tcRadio.EnableViewState = True
            tcRadio.CssClass = itemCss

            '  implementation of a radio button to denote selected quantity
            Dim radio As New RadioButton

            ' The ID is "VariantRadio" followed by the inventory key, and AddToCart_SingleGrid
            ' removes that 12-character prefix to recover the key. All radios share one group
            ' name, so only one variant can be checked.
            radio.ID = "VariantRadio" & inventoryKey
            radio.Text = ""
            radio.GroupName = "ProductVariantRadio"

            If availableInventory Then
                tcRadio.Controls.Add(radio)
            Else
                tcRadio.Text = "&nbsp;"
            End If

            tr.Cells.Add(tcRadio)
            radio = Nothing
            tcRadio = Nothing

        End If

        ' A row's price is the product's site price plus each column's adjustment, rounded to
        ' cents. Example: 10.00 with +2.50 and -1.00 shows $11.50.
        Dim priceTotal As Double = 0
        priceTotal = System.Convert.ToDouble(p.SitePrice)
        Dim j As Integer
        For j = 0 To values.Length - 1
            ' adding variant value here
            Dim tc As New TableCell
            tc.Text = values(j)
            tc.EnableViewState = False
            tc.CssClass = itemCss
            tr.Cells.Add(tc)
            tc = Nothing

            priceTotal += prices(j)

        Next

        priceTotal = Math.Round(priceTotal, 2)
        Dim sitePrice As New TableCell
        sitePrice.EnableViewState = False
        sitePrice.CssClass = itemCss
        sitePrice.Text = String.Format("{0:c}", priceTotal)
        tr.Cells.Add(sitePrice)

        If p.VariantDisplay = VariantDisplayMode.GridByColumns Then
            Dim qtyCell As New TableCell
            qtyCell.EnableViewState = True
            qtyCell.CssClass = itemCss

            Dim qtyField As New TextBox
            ' The ID is "VariantQty" plus the inventory key, and AddToCart_MultipleGrid strips the
            ' 10-character prefix. The box sits in the row's last cell, which is where that
            ' routine looks for it. It defaults to 0, so untouched rows add nothing.
            qtyField.ID = "VariantQty" & inventoryKey
            qtyField.CssClass = "FormInput"
            qtyField.Columns = 5
            qtyField.Text = "0"  '  Default is zero!

            If availableInventory Then
                qtyCell.Controls.Add(qtyField)
            Else
                qtyCell.Text = "&nbsp;"
            End If

            tr.Cells.Add(qtyCell)

            qtyField = Nothing
            qtyCell = Nothing
        End If
        t.Rows.Add(tr)
    End Sub
    ''' <summary>
    ''' Reports whether a variant may be bought and lowers qty to the stock on hand. With inventory
    ''' disabled, or a not-available status other than OutOfStock or NotAvailable, it returns True
    ''' and leaves qty alone. Otherwise an unknown key returns False. A known key caps qty at its
    ''' Qty and returns False when that Qty is at or below the low-stock notice. Example: asking for
    ''' 5 with 3 on hand and a notice of 0 sets qty to 3 and returns True.
    ''' </summary>
    Private Function IsInventoryKeyInStock(ByVal key As String, ByRef qty As Integer) As Boolean
        Dim available As Boolean = True

        If Not WebAppSettings.DisableInventory And (p.InventoryNotAvailableStatus = ProductInventoryStatus.OutOfStock Or p.InventoryNotAvailableStatus = ProductInventoryStatus.NotAvailable) Then
            Dim key2 As Catalog.ProductInventoryKey, i As Integer
            For i = 0 To p.InventoryKeys.Length - 1
                If p.InventoryKeys(i).InventoryKey = key Then
                    key2 = p.InventoryKeys(i)
                    Exit For
                End If
            Next

            If Not key2 Is Nothing Then
                ' go all out comparing qty here.
                If qty > key2.Qty Then
                    qty = key2.Qty
                End If

                ' available qty less than or equal to x variance is not valid.
                If key2.Qty <= p.InventoryLowStockNotice Then
                    available = False
                End If
            Else
                ' Keep qty as is because we don't have a valid inventory key or it's not in the cart.
                available = False
            End If

        End If

        Return available

    End Function
    ''' <summary>
    ''' Adds a two-cell row to tblOptions: the right-aligned label, and a cell holding every
    ''' supplied control in order, such as a text box followed by its validator.
    ''' </summary>
    Private Sub AddChoiceRow(ByVal propertyName As String, ByVal variantControl As WebControl())

        Dim tr As New TableRow

        ' add variant name
        Dim tdName As New TableCell
        Dim tdControl As New TableCell
        tdName.CssClass = "ProductPropertyLabel"
        tdName.Text = propertyName
        tdName.VerticalAlign = VerticalAlign.Top
        tdName.HorizontalAlign = HorizontalAlign.Right

        tdControl.CssClass = "ProductProperty"
        Dim i As Integer
        For i = 0 To variantControl.Length - 1
            tdControl.Controls.Add(variantControl(i))
        Next
        tdControl.HorizontalAlign = HorizontalAlign.Left
        tdControl.VerticalAlign = VerticalAlign.Top

        tr.Cells.Add(tdName)
        tr.Cells.Add(tdControl)
        tblOptions.Rows.Add(tr)
        tdName = Nothing
        tdControl = Nothing
        tr = Nothing

    End Sub


    ''' <summary>
    ''' Returns the shopper to the category remembered by UpdateBreadCrumbTrail, or to the site root
    ''' when no category has been recorded in this session.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        '  First check to see if products have already been entered into the shopping cart
        '  if so, we show the shopping cart page to edit the order

        If Not Session("LastCategoryID") Is Nothing Then
            Response.Redirect("category.aspx?categoryid=" & Session("LastCategoryID"))
        Else
            Response.Redirect(WebAppSettings.SiteStandardRoot)
        End If

    End Sub


    ''' <summary>
    ''' Picks an add-to-cart routine by variant display mode and by whether the product has list or
    ''' free-form choices. It then adds the selected accessories and redirects to the cart. On
    ''' failure, the routine has already put a message in msg and the page renders again. QTYERR=1
    ''' tells the cart page that a quantity was lowered to fit stock.
    ''' </summary>
    Private Sub btnAddButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddButton.Click

        msg.Clear()
        Dim processSuccessful As Boolean = True

        Dim qtyError As Boolean = False
        Dim hasChoices As Boolean = False
        Dim k As Integer
        ' This test matches the one LoadProductChoices used to decide whether to build the grid,
        ' so the routine picked here matches the controls actually on the page.
        For k = 0 To p.Choices.Length - 1 ' for testing whether or not choices fields exist
            If p.Choices(k).TypeCode = Catalog.ProductChoiceType.OptionsList Or _
                p.Choices(k).TypeCode = Catalog.ProductChoiceType.RadioButtonList Or _
                p.Choices(k).TypeCode = Catalog.ProductChoiceType.FreeForm Then
                hasChoices = True
                Exit For
            End If
        Next

        Select Case p.VariantDisplay
            Case VariantDisplayMode.GridByColumns
                If hasChoices Then
                    processSuccessful = Me.AddToCart_MultipleGrid(qtyError)
                Else
                    processSuccessful = Me.AddToCart_IndividualFields(qtyError)
                End If

            Case VariantDisplayMode.GridByRows
                If hasChoices Then
                    processSuccessful = Me.AddToCart_SingleGrid(qtyError)
                Else
                    processSuccessful = Me.AddToCart_IndividualFields(qtyError)
                End If

            Case VariantDisplayMode.IndividualFields
                processSuccessful = Me.AddToCart_IndividualFields(qtyError)
        End Select

        If processSuccessful Then

            ' Accessories are added only after the main item succeeded, each through
            ' QuickAddProduct without its own cart redirect.
            Me.AddAccessories()

            '  continue shopping here
            If Me.ViewState("CategoryID") > 0 Then
                ' A CategoryID above zero in view state is passed to the cart page as
                ' ContinueCategory.
                Me.Page.SmartNavigation = False
                If qtyError Then
                    Response.Redirect("cart.aspx?QTYERR=1&ContinueCategory=" & Me.ViewState("CategoryID"))
                Else
                    Response.Redirect("cart.aspx?ContinueCategory=" & Me.ViewState("CategoryID"))
                End If
            Else
                Me.Page.SmartNavigation = False

                If qtyError Then
                    Response.Redirect("cart.aspx?QTYERR=1")
                Else
                    Response.Redirect("cart.aspx")
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Handles GridByColumns, where each variant row has its own quantity box. A first pass checks
    ''' stock for every row, lowers quantities to what is on hand, writes the lowered numbers back
    ''' into the boxes and sums them. The minimum-quantity check applies to that total. A second
    ''' pass then adds every row whose box now holds more than zero. Example: boxes of 3 and 2, with
    ''' 2 in stock for the first key, become 2 and 2, totalling 4, and qtyError is set.
    ''' </summary>
    Private Function AddToCart_MultipleGrid(ByRef qtyError As Boolean) As Boolean
        '  Variant grid information is processed first
        '  If no items selected then return error
        '  If quantities were adjusted during the add process set Qty Adjusted to true
        Dim processSuccessful As Boolean = True

        Dim inventoryKey As String = ""
        Dim iTotalOrderQty As Integer = 0

        Dim tblGrid As Table = Me.tblOptions.FindControl("tblGrid")
        If Not tblGrid Is Nothing Then

            Dim qtyField As TextBox
            Dim i As Integer
            Dim j As Integer
            For i = 0 To tblGrid.Rows.Count - 1
                ' Only the last cell of a row can hold the quantity box. The header row and rows
                ' for unavailable variants have no controls there and are skipped.
                If tblGrid.Rows(i).Cells(tblGrid.Rows(i).Cells.Count - 1).Controls.Count > 0 Then
                    qtyField = tblGrid.Rows(i).Cells(tblGrid.Rows(i).Cells.Count - 1).Controls(0)
                End If

                If Not qtyField Is Nothing Then
                    Try
                        ' Text that is not a whole number makes Integer.Parse throw, and the empty
                        ' Catch skips that row.
                        j = Integer.Parse(qtyField.Text)
                        inventoryKey = qtyField.ID
                        ' Removing the first 10 characters drops the "VariantQty" prefix and
                        ' leaves the inventory key.
                        inventoryKey = inventoryKey.Remove(0, 10)

                        If Me.IsInventoryKeyInStock(inventoryKey, j) Then
                            iTotalOrderQty += j
                        Else ' inventory is OutOfStock 
                            ' An out-of-stock row contributes nothing; its box is reset to 0
                            ' below, which also sets qtyError.
                            j = 0 ' set quantity for this row to zero
                        End If

                        ' Compare column qtys to original qty entered
                        If j <> Integer.Parse(qtyField.Text) Then
                            qtyError = True
                            ' Return adjusted qty to qty field
                            qtyField.Text = j
                        End If
                    Catch ex As Exception

                    End Try
                End If
                qtyField = Nothing
            Next

            ' The minimum applies to the sum across rows, not to each variant. With MinimumQty 0,
            ' all boxes at 0 pass this check, add no line, and still return success.
            If iTotalOrderQty >= p.MinimumQty Then
                Dim row As Integer
                Dim column As Integer
                Dim qtyControl As TextBox

                For row = 0 To tblGrid.Rows.Count - 1
                    If tblGrid.Rows(row).Cells(tblGrid.Rows(row).Cells.Count - 1).Controls.Count > 0 Then
                        qtyControl = tblGrid.Rows(row).Cells(tblGrid.Rows(row).Cells.Count - 1).Controls(0)
                    End If
                    If Not qtyControl Is Nothing Then
                        Try
                            column = Integer.Parse(qtyControl.Text)
                            inventoryKey = qtyControl.ID
                            inventoryKey = inventoryKey.Remove(0, 10)

                            ' Add each variant to the cart
                            If column > 0 Then
                                ' A failed add marks the whole process unsuccessful, but the
                                ' remaining rows are still tried.
                                If Not AddToCart_InventoryKey(inventoryKey, column) Then
                                    processSuccessful = False
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                    End If

                    qtyControl = Nothing
                Next

            Else ' not enough total items ordered
                msg.ShowWarning("Minimum quantity is " & p.MinimumQty)
                processSuccessful = False

            End If

        Else
            msg.ShowError("An error occured while attempting to add this product to the cart. Error Code: AddToCart_SingleGrid_NoGridFound")
            processSuccessful = False

        End If

        Return processSuccessful

    End Function
    ''' <summary>
    ''' Handles GridByRows: one shared quantity from inQty is applied to the single variant whose
    ''' radio button is checked. The quantity must meet the minimum before the grid is searched. The
    ''' chosen key is then stock-checked, the quantity lowered if needed, and one cart line added.
    ''' </summary>
    Private Function AddToCart_SingleGrid(ByRef qtyError As Boolean) As Boolean
        '  Variant grid information is processed first
        '  If no items selected then return error
        '  If quantities were adjusted during the add process set Qty Adjusted to true

        Dim processSuccessful As Boolean = True
        Dim strInventoryKey As String = ""
        Dim qty As Integer = System.Convert.ToInt32(Me.inQty.Text)
        If qty >= p.MinimumQty Then

            '  Control is set for a single selection grid due to radio buttons
            Dim tblGrid As Table = Me.tblOptions.FindControl("tblGrid")

            If Not tblGrid Is Nothing Then

                Dim row As Integer
                Dim rb As RadioButton

                '  find selected radio button
                '  if not of then return error since no option has been selected
                '  otherwise, retrieve the inventory key and process order

                ' Gather all Variants from the container 
                For row = 0 To tblGrid.Rows.Count - 1
                    If tblGrid.Rows(row).Cells.Count > 0 Then
                        '  Check to make sure selected variant is in stock.
                        '  This is a check to make sure that in the period of time between loading the page
                        '  another user selected the same item.
                        If tblGrid.Rows(row).Cells(0).Controls.Count > 0 Then
                            ' In data rows the radio sits alone in the first cell. The header's
                            ' first cell and the cells of unavailable variants hold only text, so
                            ' the Controls count check skips them.
                            rb = tblGrid.Rows(row).Cells(0).Controls(0)

                            If Not rb Is Nothing Then
                                If rb.Checked = True Then
                                    strInventoryKey = rb.ID
                                    ' Removing 12 characters drops the "VariantRadio" prefix and
                                    ' leaves the inventory key.
                                    strInventoryKey = strInventoryKey.Remove(0, 12)
                                End If
                            End If
                            rb = Nothing

                        End If
                    End If
                Next

                ' Determine outcome based on result from above loop
                If strInventoryKey = "" Then
                    ' An empty key means no radio button was checked.
                    msg.ShowWarning("Please select a product.")
                    processSuccessful = False
                Else
                    Dim adjustedQty As Integer = qty

                    ' adjustedQty is lowered to the stock on hand when needed; an unavailable
                    ' variant is refused with a warning and nothing is added.
                    If Me.IsInventoryKeyInStock(strInventoryKey, adjustedQty) Then
                        ' If the adjusted qty is less than our original qty then we alert the user that we have a lesser quantity available
                        If adjustedQty <> qty Then
                            qtyError = True
                        End If

                        ' Add item to cart
                        If Me.AddToCart_InventoryKey(strInventoryKey, adjustedQty) = True Then
                            processSuccessful = True
                        Else
                            processSuccessful = False
                        End If
                    Else ' stock check failed
                        msg.ShowWarning("The option you have selected is currently out of stock. Please make another selection.")
                        processSuccessful = False ' Let them know about the error
                    End If


                End If


            Else
                msg.ShowError("An error occured while attempting to add this product to the cart. Error Code: AddToCart_SingleGrid_NoGridFound")
                processSuccessful = False

            End If

        Else ' Qty is less than minimum quantity
            msg.ShowWarning("Minimum quantity is " & p.MinimumQty)
            processSuccessful = False

        End If

        Return processSuccessful

    End Function
    ''' <summary>
    ''' Builds one order line for a grid variant and hands it to OrderServices.AddItemToCart for the
    ''' current cart. The key is read as hyphen-separated choice item IDs. Every OptionsList or
    ''' RadioButtonList item whose ID appears in it adds its text to the description, and its price,
    ''' cost, weight and shipping adjustments to the line. Any exception is shown through msg and
    ''' returned as False.
    ''' </summary>
    Private Function AddToCart_InventoryKey(ByVal inventoryKey As String, ByVal qty As Integer) As Boolean
        Dim processSuccessful As Boolean = True

        ' Step 1: Get or create the shopping cart
        '--------------------------------------------------
        Dim myCart As Order = SOLNOROStore.GetCurrentShoppingCart()

        ' Step 2: Build Inventory key from controls on page
        '--------------------------------------------------
        ' Will store this as "Free Form Text" and "Quantity"... then display as, for example:
        '   Size: Tall
        '   Color: White
        '   Qty: 5

        'converts the iventory key into a list of integers
        Dim iventoryVairablesList() As String
        Dim splitOnChar() As Char = New Char(0) {}
        splitOnChar(0) = "-"c
        ' Splitting on '-' gives the item IDs as strings, and each is converted with CInt when
        ' compared. A key part that is not an integer therefore throws and lands in the Catch.
        iventoryVairablesList = inventoryKey.Split(splitOnChar)

        Try
            '  cycle through all choices
            Dim curItem As New OrderItem
            curItem.ProductID = p.ID
            curItem.DisplayName = p.ProductName
            curItem.Qty = qty
            curItem.Weight = p.ShippingWeight
            curItem.OriginalBasePrice = p.SitePrice

            ' Add product's static additional information
            Dim i As Integer
            ' Properties hidden from the product page travel with the order item as
            ' extra-information rows, named by their display names.
            For i = 0 To p.Properties.Length - 1
                If Not p.Properties(i).DisplayOnSite Then
                    curItem.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow(p.Properties(i).DisplayName, CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i).ID))
                End If
            Next

            '  add the SKU arriabe from the InventoryKey to Order Item's ExtraInfo
            If Not p.InventoryKeys Is Nothing Then
                Dim j As Integer
                For j = 0 To p.InventoryKeys.Length - 1
                    ' The first matching inventory key's SKU, when non-blank, is stored as the
                    ' BVDISPLAYSKU extra-information row.
                    If p.InventoryKeys(j).InventoryKey = inventoryKey Then
                        If p.InventoryKeys(j).SKU.Trim.Length > 0 Then
                            curItem.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow("BVDISPLAYSKU", p.InventoryKeys(j).SKU)
                        End If
                        Exit For
                    End If
                Next
            End If

            Dim sellingPrice As Double = 0
            Dim costPriceAdjustment As Double = 0
            Dim weightAdjustment As Decimal = 0
            Dim shippingCostAdjustment As Decimal = 0

            ' loop through the choices, find the selected ones
            Dim i1 As Integer
            For i1 = 0 To p.Choices.Length - 1
                Select Case p.Choices(i1).TypeCode
                    Case Catalog.ProductChoiceType.LabelText

                    Case Catalog.ProductChoiceType.FreeForm
                        Dim t As New System.Web.UI.WebControls.TextBox
                        ' Free-form text is read back from the control created on this request and
                        ' HTML-encoded before it joins the description, which is built as HTML
                        ' with <br> separators.
                        t = FindControl("Choice" & p.Choices(i1).ID)
                        If Not t Is Nothing Then
                            curItem.DisplayDescription += "<br>" & p.Choices(i1).DisplayName & " "
                            curItem.DisplayDescription += HttpUtility.HtmlEncode(t.Text)
                        End If
                        t = Nothing

                    Case Catalog.ProductChoiceType.OptionsList, Catalog.ProductChoiceType.RadioButtonList
                        Dim i2 As Integer
                        For i2 = 0 To p.Choices(i1).Items.Length - 1
                            Dim j As Integer
                            For j = 0 To iventoryVairablesList.Length - 1
                                If p.Choices(i1).Items(i2).ID = CInt(iventoryVairablesList(j)) Then
                                    curItem.DisplayDescription += "<br>" & p.Choices(i1).DisplayName & " "
                                    curItem.DisplayDescription += p.Choices(i1).Items(i2).DisplayValue

                                    sellingPrice += p.Choices(i1).Items(i2).PriceAdjustment
                                    costPriceAdjustment += p.Choices(i1).Items(i2).CostAdjustment
                                    weightAdjustment += p.Choices(i1).Items(i2).WeightAdjustment
                                    shippingCostAdjustment += p.Choices(i1).Items(i2).ShippingCostAdjustment

                                End If
                            Next
                        Next
                End Select
            Next

            ' Example: a site price of 19.99 with adjustments of +2.50 and -1.00 gives 21.49, and
            ' with Qty 3 the line total is 64.47. Cost is rounded the same way. Weight and
            ' shipping adjustments are added unrounded, and the product's extra ship fee is added
            ' to shipping.
            curItem.SitePrice = Math.Round(p.SitePrice + sellingPrice, 2)
            curItem.SiteCost = Math.Round(p.SiteCost + costPriceAdjustment, 2)
            curItem.Weight += weightAdjustment
            curItem.ShippingCost = shippingCostAdjustment
            curItem.ShippingCost += p.ExtraShipFee
            curItem.InventoryKey = inventoryKey

            curItem.LineTotal = curItem.SitePrice * curItem.Qty
            curItem.LineTaxTotal = 0.0
            curItem.ShipSeparately = p.ShipSeparately
            curItem.NonShipping = p.NonShipping
            ' The drop-ship address is the manufacturer or vendor ID when that ID is positive,
            ' otherwise the store's contact address. ShipFromWebSite always uses the contact
            ' address, and any other mode leaves DropShipAddressID unset here.
            Select Case p.DropShipMode
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromManufacturer
                    If p.ManufacturerID > 0 Then
                        curItem.DropShipAddressID = p.ManufacturerID
                    Else
                        curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                    End If
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromWebSite
                    curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromVendor
                    If p.VendorID > 0 Then
                        curItem.DropShipAddressID = p.VendorID
                    Else
                        curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                    End If

            End Select
            curItem.DropShipMode = p.DropShipMode
            curItem.TaxClass = p.TaxClass
            curItem.TaxExempt = p.TaxExempt
            curItem.Height = p.ShippingHeight
            curItem.Width = p.ShippingWidth
            curItem.Length = p.ShippingLength
            curItem.MinimumQty = p.MinimumQty
            curItem.ImageURL = ImageHelper.ConvertLocalImageToURL(p.ImageFileSmall)
            curItem.GiftWrap = False
            curItem.GiftWrapMessage = ""
            curItem.GiftWrapAllowed = p.GiftWrapAllowed

            ' Have the pipeline and table adapter handle the request to add an item to the cart
            OrderServices.AddItemToCart(curItem, myCart.ID)
            processSuccessful = True

        Catch ex As Exception
            msg.ShowException(ex)
            processSuccessful = False
        End Try

        myCart = Nothing ' destroy reference

        Return processSuccessful  ' return whether or not the processing went successful

    End Function
    ''' <summary>
    ''' Handles individual-field products, and grid-mode products whose choices are only label or
    ''' accessory types. It reads the quantity box, checks the minimum, applies the product-level
    ''' stock cap, then walks every choice control to build the description and price and to collect
    ''' the selected item IDs. Those IDs become the inventory key used for the SKU lookup and the
    ''' variant stock check. The line is added only when every required choice was made and the
    ''' final quantity is above zero.
    ''' </summary>
    Private Function AddToCart_IndividualFields(ByRef qtyError As Boolean) As Boolean

        '  Variant grid information is processed first
        '  If no items selected then return error
        '  If quantities were adjusted during the add process set Qty Adjusted to true
        Dim processSuccessful As Boolean = True

        ' create or retrieve the shopping cart for this user
        Dim myCart As Order = SOLNOROStore.GetCurrentShoppingCart()
        Dim qty As Integer = System.Convert.ToInt32(Me.inQty.Text)
        If qty >= p.MinimumQty Then
            Try

                ' Create the myOrderItem 
                Dim myOrderItem As OrderItem = New OrderItem
                myOrderItem.ProductID = p.ID
                myOrderItem.DisplayName = p.ProductName
                myOrderItem.Qty = qty

                ' Set weight, SitePrice, SiteCost and ShippingCost
                myOrderItem.Weight = p.ShippingWeight
                myOrderItem.ShippingCost = 0
                ' The product-level cap applies when the not-available status is neither Available
                ' nor Backorder. Example: 10 available, a low-stock notice of 2 and a request for
                ' 12 give a quantity of 8 and set qtyError.
                If Not p.InventoryNotAvailableStatus = ProductInventoryStatus.Available And Not p.InventoryNotAvailableStatus = ProductInventoryStatus.Backorder Then
                    If p.InventoryAvailableQty - p.InventoryLowStockNotice < qty Then
                        myOrderItem.Qty = p.InventoryAvailableQty - p.InventoryLowStockNotice
                        qtyError = True
                    End If
                End If
                myOrderItem.OriginalBasePrice = p.SitePrice ' will calculate sale price before running pricing pipeline
                myOrderItem.SitePrice = p.SitePrice ' will calculate sale price before running pricing pipeline

                ' Add product's static additional information
                Dim i3 As Integer
                For i3 = 0 To p.Properties.Length - 1
                    If Not p.Properties(i3).DisplayOnSite Then
                        myOrderItem.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow(p.Properties(i3).DisplayName, CatalogServices.Products.GetPropertyValue(p.ID, p.Properties(i3).ID))
                    End If
                Next

                ' Search through the choices to retrieve corresponding values
                Dim i1 As Integer
                Dim i2 As Integer
                Dim controlChoice As WebControls.WebControl
                Dim notAllChoicesMade As Boolean = False

                Dim tempHash As New Hashtable
                Dim numChoiceItems As Integer = 0
                For i1 = 0 To p.Choices.Length - 1
                    ' Each control is found by the same "Choice" ID that
                    ' LoadProductChoices_IndividualFields assigned. Choices with no control on the
                    ' page are skipped entirely.
                    controlChoice = FindControl("Choice" & p.Choices(i1).ID)

                    If Not controlChoice Is Nothing Then

                        'Append choice name to display.
                        myOrderItem.DisplayDescription += "<br>" & p.Choices(i1).DisplayName & " "

                        '  Doing a different style here for lists, numbers, text entry fields
                        Select Case p.Choices(i1).TypeCode

                            Case Catalog.ProductChoiceType.OptionsList


                                '  see if one of the options were selected
                                If CType(controlChoice, DropDownList).SelectedIndex < 0 Then
                                    ' This Exit For leaves the loop over choices, not the item
                                    ' loop, so later choices are not read; notAllChoicesMade then
                                    ' blocks the add.
                                    notAllChoicesMade = True
                                    Exit For
                                End If

                                For i2 = 0 To p.Choices(i1).Items.Length - 1
                                    ' The selected value is the item ID written by the list
                                    ' builder. The null item counts as no choice made. Any other
                                    ' item adds its ID to tempHash in choice order, and its
                                    ' adjustments to the line.
                                    If p.Choices(i1).Items(i2).ID = CDbl(CType(controlChoice, DropDownList).SelectedValue) Then
                                        If p.Choices(i1).Items(i2).NullItem Then
                                            notAllChoicesMade = True
                                        Else
                                            tempHash.Add(tempHash.Count, p.Choices(i1).Items(i2).ID)
                                            myOrderItem.DisplayDescription += p.Choices(i1).Items(i2).DisplayValue
                                            myOrderItem.SitePrice += p.Choices(i1).Items(i2).PriceAdjustment
                                            myOrderItem.SiteCost += p.Choices(i1).Items(i2).CostAdjustment
                                            myOrderItem.Weight += p.Choices(i1).Items(i2).WeightAdjustment
                                            myOrderItem.ShippingCost += p.Choices(i1).Items(i2).ShippingCostAdjustment
                                        End If
                                        Exit For
                                    End If
                                Next

                            Case Catalog.ProductChoiceType.RadioButtonList

                                '  see if one of the options were selected
                                If CType(controlChoice, RadioButtonList).SelectedIndex < 0 Then
                                    notAllChoicesMade = True
                                    Exit For
                                End If

                                For i2 = 0 To p.Choices(i1).Items.Length - 1
                                    If p.Choices(i1).Items(i2).ID = CDbl(CType(controlChoice, RadioButtonList).SelectedValue) Then
                                        If p.Choices(i1).Items(i2).NullItem Then
                                            notAllChoicesMade = True
                                        Else
                                            tempHash.Add(tempHash.Count, p.Choices(i1).Items(i2).ID)
                                            myOrderItem.DisplayDescription += p.Choices(i1).Items(i2).DisplayValue
                                            myOrderItem.SitePrice += p.Choices(i1).Items(i2).PriceAdjustment
                                            myOrderItem.SiteCost += p.Choices(i1).Items(i2).CostAdjustment
                                            myOrderItem.Weight += p.Choices(i1).Items(i2).WeightAdjustment
                                            myOrderItem.ShippingCost += p.Choices(i1).Items(i2).ShippingCostAdjustment
                                        End If
                                        Exit For
                                    End If
                                Next

                            Case Catalog.ProductChoiceType.FreeForm
                                ' A REQUIRED free-form choice left blank sets notAllChoicesMade,
                                ' and Exit Select skips appending its text. Other text is trimmed
                                ' and HTML-encoded.
                                If p.Choices(i1).Html = "REQUIRED" Then
                                    ' Required field, check to see if enter data
                                    If CType(controlChoice, TextBox).Text.Trim.Length < 1 Then
                                        notAllChoicesMade = True
                                        Exit Select
                                    End If
                                End If

                                myOrderItem.DisplayDescription += HttpUtility.HtmlEncode(CType(controlChoice, TextBox).Text.Trim)

                            ' Accessory types are only counted here, since AddAccessories adds
                            ' them after this item succeeds. The count lets the stock check below
                            ' skip products whose choices are all accessories.
                            Case Catalog.ProductChoiceType.CheckList2, Catalog.ProductChoiceType.RadioButtonList2, Catalog.ProductChoiceType.ComboBox2

                                ' Not passing an InventoryKey
                                numChoiceItems += 1

                        End Select

                    End If

                    controlChoice = Nothing
                Next


                ' tempHash keys 0..n-1 hold the selected IDs in choice order, and copying them
                ' into an array gives GenerateInventoryKeyForItemIDs its input. With no selections
                ' the array is empty.
                Dim indexesList(tempHash.Count - 1) As Integer
                For i2 = 0 To tempHash.Count - 1
                    indexesList(i2) = CType(tempHash(i2), Integer)
                Next
                Dim inventoryKey As String = CatalogServices.ProductChoices.GenerateInventoryKeyForItemIDs(indexesList)

                '  add the SKU from the InventoryKey to Order Item's ExtraInfo
                If Not p.InventoryKeys Is Nothing Then
                    Dim j1 As Integer = 0
                    For j1 = 0 To p.InventoryKeys.Length - 1
                        If p.InventoryKeys(j1).InventoryKey = inventoryKey Then
                            If p.InventoryKeys(j1).SKU.Trim.Length > 0 Then
                                myOrderItem.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow("BVDISPLAYSKU", p.InventoryKeys(j1).SKU)
                            End If
                            Exit For
                        End If
                    Next
                End If

                ' The variant stock check runs only when some choice is not an accessory type and
                ' the key is not blank. An out-of-stock combination stops here with a warning
                ' before anything is added. A lowered quantity replaces the line's quantity and
                ' sets qtyError.
                Dim adjustedQty As Integer = qty
                ' Keep qty as is when this product does not have choices
                If (p.Choices.Length - numChoiceItems) > 0 Then
                    ' Verify the stock
                    If inventoryKey.Trim.Length > 0 AndAlso Not Me.IsInventoryKeyInStock(inventoryKey, adjustedQty) Then
                        ' This item is not in stock, so the user has to select another item.
                        msg.ShowWarning("The combination of options you have selected is currently out of stock. Please make another selection.")
                        AddToCart_IndividualFields = False
                        Exit Function
                    End If
                End If

                If adjustedQty <> qty Then
                    qtyError = True
                    myOrderItem.Qty = adjustedQty
                End If

                myOrderItem.InventoryKey = inventoryKey
                ' A blank key is stored as "0", the same value QuickAddProduct uses for products
                ' without variants.
                If myOrderItem.InventoryKey.Trim.Length < 1 Then
                    myOrderItem.InventoryKey = "0"
                End If
                ' The product's base cost is added on top of the choices' cost adjustments, while
                ' the site price already started from p.SitePrice. Example: a price of 15.00 with
                ' a +3.00 adjustment and Qty 2 gives a line total of 36.00.
                myOrderItem.SiteCost += p.SiteCost
                myOrderItem.LineTotal = myOrderItem.SitePrice * myOrderItem.Qty
                myOrderItem.LineTaxTotal = 0.0
                myOrderItem.ShipSeparately = p.ShipSeparately
                myOrderItem.NonShipping = p.NonShipping
                Select Case p.DropShipMode
                    Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromManufacturer
                        If p.ManufacturerID > 0 Then
                            myOrderItem.DropShipAddressID = p.ManufacturerID
                        Else
                            myOrderItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                        End If
                    Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromWebSite
                        myOrderItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                    Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromVendor
                        If p.VendorID > 0 Then
                            myOrderItem.DropShipAddressID = p.VendorID
                        Else
                            myOrderItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                        End If
                End Select
                myOrderItem.DropShipMode = p.DropShipMode
                myOrderItem.TaxClass = p.TaxClass
                myOrderItem.TaxExempt = p.TaxExempt
                myOrderItem.Height = p.ShippingHeight
                myOrderItem.Width = p.ShippingWidth
                myOrderItem.Length = p.ShippingLength
                myOrderItem.MinimumQty = p.MinimumQty
                myOrderItem.ImageURL = ImageHelper.ConvertLocalImageToURL(p.ImageFileSmall)
                myOrderItem.GiftWrap = False
                myOrderItem.GiftWrapMessage = ""
                myOrderItem.GiftWrapAllowed = p.GiftWrapAllowed
                myOrderItem.ShippingCost += p.ExtraShipFee

                ' A quantity capped to zero still counts as success but adds no line. qtyError was
                ' set by the cap, so the cart redirect carries QTYERR=1.
                If notAllChoicesMade = False Then
                    ' Do not add to cart if quantity is zero
                    If myOrderItem.Qty > 0 Then
                        OrderServices.AddItemToCart(myOrderItem, myCart.ID)
                    End If
                    processSuccessful = True
                Else
                    msg.ShowWarning("Please make a selection for all choices before attempting to add to your cart.")
                    processSuccessful = False

                End If

            Catch ex As Exception
                msg.ShowException(ex)
                processSuccessful = False
            End Try
        Else
            'Did not add to the cart, minimum qty violated for the product
            msg.ShowWarning("Minimum quantity is " & p.MinimumQty)
            processSuccessful = False

        End If
        myCart = Nothing ' destroy reference

        Return processSuccessful  ' return whether or not the processing went successful

    End Function

    ''' <summary>
    ''' Adds the product ID kept in ViewState to the current shopper's wish list and opens the
    ''' wish-list page. The button is made visible only for authenticated users.
    ''' </summary>
    Private Sub WishListButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles WishListButton.Click

        'get the current UserAccount
        Dim myUser As Membership.UserAccount = SOLNOROStore.GetCurrentUser()
        MembershipServices.WishListAdd(myUser, ViewState("ProductID"))
        Response.Redirect("myaccount_WishList.aspx")

    End Sub
    ''' <summary>
    ''' Adds a product without choices straight to the cart at the given quantity, raised to the
    ''' product's minimum. A product with choices is sent to its own product page instead, since its
    ''' inventory key depends on the selections. Page_Load calls this for quick-add links with
    ''' redirect True, and AddAccessories calls it with redirect False for each selected accessory.
    ''' </summary>
    Private Sub QuickAddProduct(ByVal productID As String, ByVal quantity As Integer, ByVal redirect As Boolean)

        Dim myQAProduct As Catalog.Product
        Dim qtyError As Boolean
        Dim myCart As Order = SOLNOROStore.GetCurrentShoppingCart()
        myQAProduct = CatalogServices.Products.GetProductHeavy(productID, True)

        ' The pricing pipeline runs on this product too, so the cart line uses the same SitePrice
        ' a product page would show.
        TorriTra.IXNOTRO.Core.Pipelines.ProductPricingPipeline.Run(myQAProduct)

        qtyError = False
        ' Example: a requested 1 with a minimum of 3 becomes 3. A minimum of 0 leaves a requested
        ' 0 at 0, and such a line is not added.
        If quantity < myQAProduct.MinimumQty Then
            quantity = myQAProduct.MinimumQty
        End If

        '  If the product has choices, send it back to the product page so customer
        '  can make their choices and ensure correct inventory keys are associated
        '  with the choices they select

        If Not myQAProduct.Choices Is Nothing AndAlso myQAProduct.Choices.Length > 0 Then
            ' This redirect happens whatever the redirect argument is, so an accessory that has
            ' choices takes the shopper to that accessory's page instead of the cart.
            Response.Redirect("productinfo.aspx?productID=" & myQAProduct.ID)
        End If

        '  add product to cart
        Try
            Dim curItem As New OrderItem
            curItem.ProductID = myQAProduct.ID
            curItem.DisplayName = myQAProduct.ProductName
            curItem.Qty = quantity

            ' Uses the same product-level cap as AddToCart_IndividualFields: stock on hand minus
            ' the low-stock notice, applied when the not-available status is neither Available nor
            ' Backorder.
            If Not myQAProduct.InventoryNotAvailableStatus = ProductInventoryStatus.Available And Not myQAProduct.InventoryNotAvailableStatus = ProductInventoryStatus.Backorder Then
                If myQAProduct.InventoryAvailableQty - myQAProduct.InventoryLowStockNotice < quantity Then
                    curItem.Qty = myQAProduct.InventoryAvailableQty - myQAProduct.InventoryLowStockNotice
                    qtyError = True
                End If
            End If

            curItem.OriginalBasePrice = myQAProduct.SitePrice
            curItem.SitePrice = myQAProduct.SitePrice

            Dim i1 As Integer
            For i1 = 0 To myQAProduct.Properties.Length - 1
                If Not myQAProduct.Properties(i1).DisplayOnSite Then
                    curItem.ExtraInformation.ExtraInformationDictionary.AddExtraInformationDictionaryRow(myQAProduct.Properties(i1).DisplayName, CatalogServices.Products.GetPropertyValue(myQAProduct.ID, myQAProduct.Properties(i1).ID))
                End If
            Next

            ' A product without variants is stored with the inventory key "0".
            If curItem.InventoryKey.Trim.Length < 1 Then
                curItem.InventoryKey = "0"
            End If
            curItem.SiteCost = myQAProduct.SiteCost
            curItem.LineTotal = curItem.SitePrice * curItem.Qty
            curItem.LineTaxTotal = 0.0
            curItem.ShipSeparately = myQAProduct.ShipSeparately
            curItem.NonShipping = myQAProduct.NonShipping
            Select Case myQAProduct.DropShipMode
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromManufacturer
                    If myQAProduct.ManufacturerID > 0 Then
                        curItem.DropShipAddressID = myQAProduct.ManufacturerID
                    Else
                        curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                    End If
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromWebSite
                    curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                Case TorriTra.IXNOTRO.Core.Catalog.ProductDropShipMode.ShipFromVendor
                    If myQAProduct.VendorID > 0 Then
                        curItem.DropShipAddressID = myQAProduct.VendorID
                    Else
                        curItem.DropShipAddressID = WebAppSettings.ContactAddress.ID
                    End If
            End Select
            curItem.DropShipMode = myQAProduct.DropShipMode
            curItem.TaxClass = myQAProduct.TaxClass
            curItem.TaxExempt = myQAProduct.TaxExempt
            curItem.Height = myQAProduct.ShippingHeight
            curItem.Width = myQAProduct.ShippingWidth
            curItem.Length = myQAProduct.ShippingLength
            curItem.Weight = myQAProduct.ShippingWeight
            curItem.MinimumQty = myQAProduct.MinimumQty
            curItem.ImageURL = ImageHelper.ConvertLocalImageToURL(myQAProduct.ImageFileSmall)
            curItem.GiftWrap = False
            curItem.GiftWrapMessage = ""
            curItem.GiftWrapAllowed = myQAProduct.GiftWrapAllowed
            curItem.ShippingCost += myQAProduct.ExtraShipFee

            ' Have the pipeline and table adapter handle the request to add an item to the cart
            If curItem.Qty > 0 Then OrderServices.AddItemToCart(curItem, myCart.ID)

        Catch ex As Exception
            msg.ShowException(ex)
        End Try

        ' Redirect the user to the cart page if necessary
        If redirect Then
            ' QTYERR=1 tells the cart page that stock lowered the quantity.
            If qtyError Then
                Response.Redirect("cart.aspx?QTYERR=1")
            Else
                Response.Redirect("cart.aspx")
            End If
        End If

    End Sub

    Private Sub btnAmazon_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' no longer used 
    End Sub

    ''' <summary>
    ''' Adds the products picked in the check-list, drop-down and radio-list accessory choices as
    ''' separate cart lines. Each selected item's DisplayValue is the product ID. Its
    ''' PriceAdjustment, converted to an integer, is the quantity passed to QuickAddProduct, which
    ''' raises it to that product's minimum. Example: an adjustment of 2 adds two units, and 0 with
    ''' a minimum of 0 adds nothing. Null items are skipped.
    ''' </summary>
    Private Sub AddAccessories()
        Dim i As Integer
        If Not p Is Nothing Then
            For i = 0 To p.Choices.Length - 1
                Select Case p.Choices(i).TypeCode
                    Case Catalog.ProductChoiceType.CheckList2

                        Dim choiceItems As CheckBoxList = FindControl("Choice" & p.Choices(i).ID)
                        If Not choiceItems Is Nothing Then
                            Dim j As Integer
                            Dim k As Integer
                            ' Every checked box in a check list is matched to its item by ID, so
                            ' one check list can add several accessories.
                            For j = 0 To choiceItems.Items.Count - 1
                                If choiceItems.Items(j).Selected Then
                                    For k = 0 To p.Choices(i).Items.Length - 1
                                        'Compare ID to each instance in collection
                                        If p.Choices(i).Items(k).ID = CDbl(choiceItems.Items(j).Value) Then
                                            If p.Choices(i).Items(k).NullItem Then
                                                Exit For
                                            Else
                                                QuickAddProduct(p.Choices(i).Items(k).DisplayValue, System.Convert.ToInt32(p.Choices(i).Items(k).PriceAdjustment), False)
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If

                    Case Catalog.ProductChoiceType.ComboBox2

                        Dim accDropDown As DropDownList = FindControl("Choice" & p.Choices(i).ID)
                        ' Drop-downs and radio lists add at most their one selected accessory; no
                        ' selection adds nothing.
                        If Not accDropDown Is Nothing AndAlso Not accDropDown.SelectedItem Is Nothing Then
                            Dim j As Integer
                            For j = 0 To p.Choices(i).Items.Length - 1
                                'Compare acc id to each instance in collection
                                If p.Choices(i).Items(j).ID = CDbl(accDropDown.SelectedValue) Then
                                    If p.Choices(i).Items(j).NullItem Then
                                        Exit For
                                    Else
                                        QuickAddProduct(p.Choices(i).Items(j).DisplayValue, System.Convert.ToInt32(p.Choices(i).Items(j).PriceAdjustment), False)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                    Case Catalog.ProductChoiceType.RadioButtonList2

                        Dim accRadioList As RadioButtonList = FindControl("Choice" & p.Choices(i).ID)
                        If Not accRadioList Is Nothing AndAlso Not accRadioList.SelectedItem Is Nothing Then
                            Dim j As Integer
                            For j = 0 To p.Choices(i).Items.Length - 1
                                'Compare acc id to each instance in collection
                                If p.Choices(i).Items(j).ID = CDbl(accRadioList.SelectedValue) Then
                                    If p.Choices(i).Items(j).NullItem Then
                                        Exit For
                                    Else
                                        QuickAddProduct(p.Choices(i).Items(j).DisplayValue, System.Convert.ToInt32(p.Choices(i).Items(j).PriceAdjustment), False)
                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                End Select
            Next
        End If

    End Sub

End Class
