' Displays a product's images one at a time for the product named by the productID request
' parameter, with previous and next buttons stepping through the product's additional images.
' Page_Load runs on every request: it looks the product up again and, for ordinary products,
' refills _Images, because that field does not carry over between requests. The 1-based position
' is kept in ViewState("Index"). The button handlers change that position and call LoadImages,
' relying on Page_Load having already filled _Images. Products of type -100 take a separate path
' that shows one cached image with no paging.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.AmazonWebServices3
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext

Public Class ZoomImage
    Inherits BaseStorePage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents dlImages As System.Web.UI.WebControls.DataList
    Protected WithEvents btnLast As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnNext As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblCount As System.Web.UI.WebControls.Label
    Protected WithEvents imgMain As System.Web.UI.WebControls.Image
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Private _Images As DataTable


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetURL = PersonalizationServices.GetPersonalizedStyleSheet()
            Me.PageTitle = "Additional Images"
            btnLast.ImageUrl = ImageHelper.GetThemedButton("Last.gif")
            btnNext.ImageUrl = ImageHelper.GetThemedButton("Next.gif")
        End If

        Dim ProdID As String = Request.Params("productID")
        ' Saved on every request so that LoadImages can read the product ID back from ViewState in
        ' the -100 branch.
        ViewState("ID") = ProdID
        Dim _Product As Catalog.Product = CatalogServices.Products.GetProduct(ProdID, False)
        If _Product IsNot Nothing Then
            ' Products of this type skip the additional-image table, so _Images stays Nothing and
            ' both click handlers do nothing for them.
            If _Product.ProductTypeID = -100 Then
                'Handles Amazon Product Button
                If Not Page.IsPostBack Then
                    ViewState("Index") = 1
                    LoadImages(True)
                End If
            Else
                ' Done before the postback test because the click handlers run after Load and need
                ' the table present, or they return without changing anything.
                _Images = CatalogServices.Products.GetAdditionalImagesForProduct(ProdID)
                If Not Page.IsPostBack Then
                    ' Reset to the first image only on the first request; on postbacks the index
                    ' carried in ViewState is kept.
                    ViewState("Index") = 1
                    LoadImages(False)
                End If
            End If
        End If
        _Product = Nothing
    End Sub

    Private Sub LoadImages(ByVal isAmazon As Boolean)
        If isAmazon Then
            Dim _AmzProduct As AmazonProduct = AmazonCache.GetAmazonProduct(CStr(ViewState("ID")))
            If _AmzProduct IsNot Nothing Then
                btnNext.Visible = False
                btnLast.Visible = False
                lblCount.Text = "1 of 1"
                imgMain.ImageUrl = _AmzProduct.ImageURLLarge
            End If
            _AmzProduct = Nothing
        Else
            If _Images IsNot Nothing Then
                ' Example: index 2 with 3 rows gives "2 of 3" and shows both buttons; index 1 with
                ' 1 row gives "1 of 1" and hides both.
                lblCount.Text = ViewState("Index") & " of " & _Images.Rows.Count
                Dim _Idx As Integer = CInt(ViewState("Index"))

                If _Idx > 1 Then btnLast.Visible = True Else btnLast.Visible = False
                If _Idx < (_Images.Rows.Count) Then btnNext.Visible = True Else btnNext.Visible = False
                Try
                    ' Rows are zero-based, so index 1 reads row 0. With an empty table, or if the
                    ' lookup throws, the image URL keeps its previous value.
                    imgMain.ImageUrl = ImageHelper.GetValidImage(_Images.Rows.Item(_Idx - 1).Item("FileName"))
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnLast.Click
        If _Images IsNot Nothing Then
            ' The index is not lowered below 1, but LoadImages is still called so the label and
            ' buttons are redrawn.
            If ViewState("Index") > 1 Then
                ViewState("Index") -= 1
            End If
            LoadImages(False)
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNext.Click
        If _Images IsNot Nothing Then
            ' The index is not raised past the row count, which keeps the row lookup in LoadImages
            ' in range.
            If ViewState("Index") < _Images.Rows.Count Then
                ViewState("Index") += 1
            End If
            LoadImages(False)
        End If
    End Sub

End Class
