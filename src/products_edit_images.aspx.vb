' Edits a catalog product's small and medium image files and its list of additional images. On
' first load it keeps the product ID in ViewState, applies file choices returned from
' ImageBrowser.aspx (SURL, MURL and AAID-prefixed parameters), fills the fields and grid, then
' resizes a returned additional image into any missing small or medium file. Each choose-a-file
' action saves the fields first, then redirects to the image browser with a ReturnUrl back here
' and a ReturnName naming the value to set, so the choice comes back as a parameter on the next
' first load. Products of type -100 show remote image URLs from a cache instead of the editable
' fields.
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class products_products_edit_images
    Inherits BaseAdminPage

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

#Region " PageEvents "

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        'Verify that the current user has access to this page
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.BlueVelvetDatabase)
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.ProductCatalog)

        'Clear cache controls
        Response.Cache.SetExpires(DateTime.UtcNow.ToLocalTime)
        ' Expiring now with no-cache makes the browser refetch the page rather than reuse a copy,
        ' so each return from the image browser runs the first-load path again.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetValidUntilExpires(True)

        ' Everything below runs only on a first request; postbacks rely on ViewState("ID") and the
        ' control state set here.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription


            ' get the ID from the query line
            Me.ViewState("ID") = Request.Params("ID")

            'Look for possible returned values from browser
            Dim intParam As Integer
            ' Every parameter whose key starts with AAID is taken as a file chosen for the
            ' additional image whose ID follows the prefix. This runs before LoadImages so the
            ' grid binds the updated records.
            For intParam = 0 To Request.Params.Count - 1
                If Request.Params.GetKey(intParam).StartsWith("AAID") Then
                    UpdateAdditionalImage(Request.Params.GetKey(intParam), Request.Params(intParam))
                End If
            Next

            ' load the current settings
            LoadImages()

            'Auto Generate Resized Images if needed
            AutoGenerateImages()
        End If
    End Sub

    Sub LoadImages()
        If Not (Me.ViewState("ID") Is Nothing) Then
            Dim BVProd As New TorriTra.IXNOTRO.Core.Catalog.Product
            BVProd = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProduct(CType(Me.ViewState("ID"), String))
            If Not (BVProd Is Nothing) Then
                ' Type -100 gets the read-only remote panel; every other type gets the editable
                ' fields and previews, and the two panels are never both visible.
                If BVProd.ProductTypeID = -100 Then
                    pnlAmazon.Visible = True
                    pnlMain.Visible = False
                    Dim BVProdRemote As TorriTra.AmazonWebServices3.AmazonProduct
                    ' The remote images come from AmazonCache keyed by the product ID; when it
                    ' returns Nothing the three image controls keep their current URLs.
                    BVProdRemote = TorriTra.IXNOTRO.Core.AmazonCache.GetAmazonProduct(BVProd.ID)
                    If Not (BVProdRemote Is Nothing) Then
                        imgAmazonSmall.ImageUrl = BVProdRemote.ImageURLSmall
                        imgAmazonMedium.ImageUrl = BVProdRemote.ImageURLMedium
                        imgAmazonLarge.ImageUrl = BVProdRemote.ImageURLLarge
                    End If
                    BVProdRemote = Nothing
                Else
                    pnlAmazon.Visible = False
                    pnlMain.Visible = True
                    ' get main product image if any
                    ImageFileSmallField.Text = BVProd.ImageFileSmall
                    'Look for possible returned value from browser
                    If Not Request.Params("SURL") Is Nothing Then
                        ImageFileSmallField.Text = Request.Params("SURL")
                    End If
                    Dim ImageInfoSmall As TorriTra.IXNOTRO.Core.ImageHelper.ImageInfo
                    ImageInfoSmall = TorriTra.IXNOTRO.Core.ImageHelper.GetImageInformation(Me.ImageFileSmallField.Text)
                    ' The label is HTML, with dimensions and size on two lines split by the <br>.
                    lblInfoSmall.Text = ImageInfoSmall.FormattedDimensions & "<br>" & ImageInfoSmall.FormattedSize

                    ' get medium product image if any
                    ImageFileMediumField.Text = BVProd.ImageFileMedium
                    'Look for possible returned value from browser
                    If Not Request.Params("MURL") Is Nothing Then
                        ImageFileMediumField.Text = Request.Params("MURL")
                    End If
                    Dim ImageInfoMedium As TorriTra.IXNOTRO.Core.ImageHelper.ImageInfo
                    ImageInfoMedium = TorriTra.IXNOTRO.Core.ImageHelper.GetImageInformation(Me.ImageFileMediumField.Text)
                    lblInfoMedium.Text = ImageInfoMedium.FormattedDimensions & "<br>" & ImageInfoMedium.FormattedSize

                    'Save settings as crude hack - needs to operate on older version of data
                    BVProd.ImageFileMedium = ImageFileMediumField.Text
                    BVProd.ImageFileSmall = ImageFileSmallField.Text
                    ' Writing the fields back persists a file returned as SURL or MURL
                    ' immediately, even if the user leaves without pressing save.
                    TorriTra.IXNOTRO.Core.CatalogServices.Products.Update(BVProd)

                    LoadPreviews()

                End If

                ' Runs for both panel types.
                lblProductName.Text = BVProd.ID & " " & BVProd.ProductName
            End If
            BVProd = Nothing
        End If
        ' The additional-image grid is rebound even when no ID is in ViewState.
        LoadAdditionalImages()
        ' Pairs with AutoGenerateImages, which only fills a size whose field is blank.
        If ImageFileMediumField.Text.Trim.Length < 1 Or ImageFileSmallField.Text.Trim.Length < 1 Then
            msg.ShowInformation("Hint: Upload an additional image first to automatically generate smaller sizes.")
        End If
    End Sub

    Private Sub LoadPreviews()
        Dim strImage As String = ""
        strImage = TorriTra.IXNOTRO.Core.ImageHelper.GetValidImage(CType(ImageFileSmallField.Text, String))
        ' Path.Combine turns an app-relative path such as images/products/a.jpg into
        ' ../images/products/a.jpg; a path that starts with a slash counts as rooted and is
        ' returned unchanged.
        imgPreviewSmall.ImageUrl = Path.Combine("../", strImage) 'Work around is due to beta version of .NET framework
        strImage = TorriTra.IXNOTRO.Core.ImageHelper.GetValidImage(CType(ImageFileMediumField.Text, String))
        imgPreviewMedium.ImageUrl = Path.Combine("../", strImage) 'Work around is due to beta version of .NET framework
    End Sub


    Private Sub LoadAdditionalImages()
        Dim Image As New TorriTra.IXNOTRO.Core.Catalog.ProductImage
        dgImages.DataSource = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetAdditionalImagesForProduct(CType(Me.ViewState("ID"), String))
        dgImages.DataBind()
        Image = Nothing
    End Sub

    Private Sub dgImages_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgImages.ItemDataBound
        ' bind each row to product data
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The grid's DataKeys hold ProductImage IDs, indexed by the row's ItemIndex; header
            ' and footer rows are skipped because they have no key.
            Dim ImageID As Integer = CInt(dgImages.DataKeys(e.Item.ItemIndex))
            ' call the data layer and update the record
            Dim Image As New TorriTra.IXNOTRO.Core.Catalog.ProductImage
            ' The record is fetched again by ID to get its caption for the alternate text.
            Image = TorriTra.IXNOTRO.Core.CatalogServices.ProductImages.GetProductImage(ImageID)
            If Not (Image Is Nothing) Then
                Dim imgAdditional As System.Web.UI.WebControls.Image = CType(e.Item.FindControl("imgAdditional"), System.Web.UI.WebControls.Image)
                Dim lblAdditional As Label = CType(e.Item.FindControl("lblAdditional"), Label)
                Dim imgPath As String = TorriTra.IXNOTRO.Core.ImageHelper.GetValidImage(CStr(DataBinder.Eval(e.Item.DataItem, "FileName")))
                Dim ImageInfoMedium As TorriTra.IXNOTRO.Core.ImageHelper.ImageInfo
                ' Size information is read from the app-relative path before the ../ prefix is
                ' added for the browser URL.
                ImageInfoMedium = TorriTra.IXNOTRO.Core.ImageHelper.GetImageInformation(imgPath)
                lblAdditional.Text = ImageInfoMedium.FormattedDimensions & "<br>" & ImageInfoMedium.FormattedSize
                imgPath = Path.Combine("../", imgPath)
                Dim strImageExt As String = Path.GetExtension(imgPath).ToLower
                imgAdditional.ImageUrl = imgPath
                imgAdditional.AlternateText = Image.Caption
            End If
            Image = Nothing
        End If
    End Sub

    Private Sub dgImages_EditCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgImages.EditCommand
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ImageID As Integer = CInt(dgImages.DataKeys(e.Item.ItemIndex))
            ' ReturnName is AAID followed by the image ID, e.g. AAID42 for image 42; Page_Load
            ' later updates that record from the parameter of that name.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" + Server.UrlEncode("products_products_edit_images.aspx?id=" & Me.ViewState("ID")) + "&ReturnName=" + Server.UrlEncode("AAID") & ImageID & "&startDir=images\products")
        End If
    End Sub

    Private Sub dgImages_DeleteCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles dgImages.DeleteCommand
        ' which item did we click on?
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ImageID As Integer = CInt(dgImages.DataKeys(e.Item.ItemIndex))
            TorriTra.IXNOTRO.Core.CatalogServices.ProductImages.Delete(ImageID)
            ' Rebinding drops the deleted row from the grid.
            LoadAdditionalImages()
        End If

    End Sub

#End Region

#Region " Event Procedures "

    Private Sub btnSaveChanges_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveChanges.Click
        If SaveCurrentSettings() Then
            ' The redirect happens only after a successful save; on failure the page stays so the
            ' message can be read.
            Response.Redirect("products_products_edit.aspx?id=" & Me.ViewState("ID"))
        End If
    End Sub

    Private Function SaveCurrentSettings() As Boolean
        Dim success As Boolean = False
        msg.Clear()
        Dim bvProduct As New TorriTra.IXNOTRO.Core.Catalog.Product
        bvProduct = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProduct(CType(Me.ViewState("ID"), String))
        If Not (bvProduct Is Nothing) Then
            ' Values are trimmed before storing, so blank-only fields save as empty. A product of
            ' type -100 keeps its images: LoadImages never fills the fields for it.
            If bvProduct.ProductTypeID <> -100 Then
                bvProduct.ImageFileSmall = Me.ImageFileSmallField.Text.Trim()
                bvProduct.ImageFileMedium = Me.ImageFileMediumField.Text.Trim()
            End If

            ' A False from Update leaves success False with no message; only a missing product
            ' shows the error below.
            If TorriTra.IXNOTRO.Core.CatalogServices.Products.Update(bvProduct) Then
                success = True
            End If
        Else
            success = False
            msg.ShowError("Couldn't save changes!")
        End If

        bvProduct = Nothing
        Return success

    End Function

    Private Sub btnSelectSmall_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectSmall.Click
        'Save First then choose image
        If SaveCurrentSettings() Then
            ' Saving first keeps any typed edits, since the redirect drops this page's state; SURL
            ' is the parameter LoadImages reads back.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" + Server.UrlEncode("products_products_edit_images.aspx?id=" & Me.ViewState("ID")) + "&ReturnName=" + Server.UrlEncode("SURL") + "&startDir=images\products")
        End If
    End Sub

    Private Sub btnSelectMedium_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSelectMedium.Click
        'Save First then choose image
        If SaveCurrentSettings() Then
            ' MURL is the parameter LoadImages reads back for the medium field.
            Response.Redirect("ImageBrowser.aspx?ReturnUrl=" + Server.UrlEncode("products_products_edit_images.aspx?id=" & Me.ViewState("ID")) + "&ReturnName=" + Server.UrlEncode("MURL") + "&startDir=images\products")
        End If
    End Sub

    Private Sub btnAddAdditionalImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAdditionalImage.Click
        'Save First then add additional image
        If SaveCurrentSettings() Then
            msg.Clear()
            Dim productImage As New TorriTra.IXNOTRO.Core.Catalog.ProductImage
            productImage.ProductID = CType(Me.ViewState("ID"), String)
            productImage.FileName = ""
            productImage.Caption = ""
            ' A blank record is created first so it has an ID; the redirect relies on
            ' CreateNewProductImage having set productImage.ID.
            If TorriTra.IXNOTRO.Core.CatalogServices.ProductImages.CreateNewProductImage(productImage) Then
                Response.Redirect("ImageBrowser.aspx?ReturnUrl=" + Server.UrlEncode("products_products_edit_images.aspx?id=" & Me.ViewState("ID")) + "&ReturnName=" + Server.UrlEncode("AAID") & productImage.ID & "&startDir=images\products")
            Else
                msg.ShowError("Couldn't Save New Product Image!")
            End If
        End If
    End Sub

    Private Sub UpdateAdditionalImage(ByVal paramName As String, ByVal paramValue As String)
        ' get the ID of the value
        Dim ImageID As String = paramName.Substring(4, paramName.Length - 4)

        ' call the data layer and update the record
        Dim Image As New TorriTra.IXNOTRO.Core.Catalog.ProductImage
        ' The ID is the key after its four-character AAID prefix, e.g. AAID42 gives 42; an empty
        ' or non-numeric suffix makes Convert.ToInt32 throw FormatException.
        Image = TorriTra.IXNOTRO.Core.CatalogServices.ProductImages.GetProductImage(Convert.ToInt32(ImageID))
        If Not (Image Is Nothing) Then
            Image.FileName = paramValue
            TorriTra.IXNOTRO.Core.CatalogServices.ProductImages.Update(Image)
        End If
        Image = Nothing

    End Sub

    Private Sub producttabs_ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles producttabs.ButtonClicked
        ' The save result is ignored, so a failed save does not stop the tab action.
        SaveCurrentSettings()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Runs after LoadImages, so the blank checks below see the stored small and medium values and
    ''' only missing sizes are generated. Once a size is filled by the first qualifying AAID
    ''' parameter, later parameters do not regenerate it.
    ''' </summary>
    Private Sub AutoGenerateImages()
        ' Look for possible returned values from browser
        Dim intParam As Integer
        Dim blnCreatedImages As Boolean = False
        For intParam = 0 To Request.Params.Count - 1
            ' Parameters whose value resolves outside the application folder are skipped, so
            ' nothing is read or written elsewhere on disk.
            If Request.Params.GetKey(intParam).StartsWith("AAID") AndAlso IsWithinApplicationFolder(Request.Params(intParam)) Then

                Dim ImageURL As String
                ImageURL = Request.Params(intParam)
                Dim AddImageUrl As String = ImageURL
                AddImageUrl = AddImageUrl.Replace("/", "\")
                AddImageUrl = AddImageUrl.TrimStart("\"c)
                ' Example: /images/products/a.jpg becomes images\products\a.jpg and, with an
                ' application path of C:\site\, the file C:\site\images\products\a.jpg.
                Dim AddImagePath As Object = Path.Combine(Request.PhysicalApplicationPath, AddImageUrl)

                'Create Small Version if needed
                If ImageFileSmallField.Text.Trim.Length < 1 Then
                    Dim SmallImageName As String
                    SmallImageName = Path.Combine(Path.GetDirectoryName(CType(AddImagePath, String)), Path.GetFileNameWithoutExtension(CType(AddImagePath, String)))
                    SmallImageName &= "_small"
                    ' Example: C:\site\images\products\a.jpg gives
                    ' C:\site\images\products\a_small.jpg beside the source.
                    SmallImageName &= Path.GetExtension(CType(AddImagePath, String))

                    ' The configured small height is passed before the width.
                    TorriTra.IXNOTRO.Core.ImageHelper.ResizeImage(CType(AddImagePath, String), SmallImageName, TorriTra.IXNOTRO.Core.WebAppSettings.ImagesSmallHeight, TorriTra.IXNOTRO.Core.WebAppSettings.ImagesSmallWidth)
                    ImageFileSmallField.Text = ImageURL
                    ' The stored value keeps the URL form, e.g. /images/products/a.jpg becomes
                    ' /images/products/a_small.jpg. The URL needs an extension, because Replace
                    ' throws on an empty search string, and every occurrence of the extension text
                    ' in the URL is replaced.
                    ImageFileSmallField.Text = Me.ImageFileSmallField.Text.Replace(Path.GetExtension(ImageURL), "_small" & Path.GetExtension(ImageURL))
                    blnCreatedImages = True
                End If

                'Create Medium Version if needed
                If ImageFileMediumField.Text.Trim.Length < 1 Then
                    Dim MediumImageName As String
                    MediumImageName = Path.Combine(Path.GetDirectoryName(CType(AddImagePath, String)), Path.GetFileNameWithoutExtension(CType(AddImagePath, String)))
                    MediumImageName &= "_medium"
                    MediumImageName &= Path.GetExtension(CType(AddImagePath, String))

                    TorriTra.IXNOTRO.Core.ImageHelper.ResizeImage(CType(AddImagePath, String), MediumImageName, TorriTra.IXNOTRO.Core.WebAppSettings.ImagesMediumHeight, TorriTra.IXNOTRO.Core.WebAppSettings.ImagesMediumWidth)
                    Me.ImageFileMediumField.Text = ImageURL
                    ' Same renaming as the small field, e.g. a.jpg becomes a_medium.jpg.
                    Me.ImageFileMediumField.Text = Me.ImageFileMediumField.Text.Replace(Path.GetExtension(ImageURL), "_medium" & Path.GetExtension(ImageURL))
                    blnCreatedImages = True
                End If

                'save the record
                Dim bvProduct As New TorriTra.IXNOTRO.Core.Catalog.Product
                ' The product is saved once for each qualifying parameter, whether or not a size
                ' was generated, and this save does not check the product type.
                bvProduct = TorriTra.IXNOTRO.Core.CatalogServices.Products.GetProduct(CType(Me.ViewState("ID"), String))
                If Not (bvProduct Is Nothing) Then
                    bvProduct.ImageFileSmall = Me.ImageFileSmallField.Text.Trim()
                    bvProduct.ImageFileMedium = Me.ImageFileMediumField.Text.Trim()
                    TorriTra.IXNOTRO.Core.CatalogServices.Products.Update(bvProduct)
                End If
                bvProduct = Nothing

            End If
        Next

        ' Reloading refreshes the previews and size labels for the new files; LoadImages also
        ' saves the fields again and rebinds the grid.
        If blnCreatedImages Then LoadImages()

    End Sub

    Private Function IsWithinApplicationFolder(ByVal imageUrl As String) As Boolean
        Dim basePath As String = Path.GetFullPath(Request.PhysicalApplicationPath)
        ' The trailing separator keeps a sibling such as C:\site2\ from matching the prefix
        ' C:\site.
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        ' Normalized the same way as AutoGenerateImages, so the path checked is the path later
        ' used.
        Dim relativePath As String = imageUrl.Replace("/", "\").TrimStart("\"c)
        ' GetFullPath resolves .. segments, e.g. ../../x.jpg from C:\site\ gives C:\x.jpg, which
        ' fails the prefix test; a drive-rooted value replaces the base in Path.Combine and is
        ' also rejected.
        Dim fullPath As String = Path.GetFullPath(Path.Combine(basePath, relativePath))
        ' The comparison ignores case and needs a longer path, so the application folder itself is
        ' not accepted.
        Return fullPath.Length > basePath.Length AndAlso String.Compare(fullPath, 0, basePath, 0, basePath.Length, True) = 0
    End Function

#End Region


    '*******************************************
    'Automagically recreated objects
    '-------------------------------------------
    Protected WithEvents lstSmallFormat As System.Web.UI.WebControls.DropDownList
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblProductName As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The three grid handlers read each row's DataKeys entry as its ProductImage ID.
    ''' </summary>
    Protected WithEvents dgImages As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents imgPreviewSmall As System.Web.UI.WebControls.Image
    Protected WithEvents lblInfoSmall As System.Web.UI.WebControls.Label
    Protected WithEvents btnSelectSmall As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageFileSmallField As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgPreviewMedium As System.Web.UI.WebControls.Image
    Protected WithEvents ImageFileMediumField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSelectMedium As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblInfoMedium As System.Web.UI.WebControls.Label
    Protected WithEvents btnAddAdditionalImage As System.Web.UI.WebControls.Button
    Protected WithEvents btnSaveChanges As System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Cleared at the start of each save; shows the upload hint and the save errors.
    ''' </summary>
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents imgAmazonSmall As System.Web.UI.WebControls.Image
    Protected WithEvents imgAmazonMedium As System.Web.UI.WebControls.Image
    Protected WithEvents imgAmazonLarge As System.Web.UI.WebControls.Image
    Protected WithEvents pnlAmazon As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlMain As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Switching tabs raises ButtonClicked, which saves the current fields.
    ''' </summary>
    Protected WithEvents producttabs As AdminProductTabs

End Class
