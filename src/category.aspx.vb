' Renders a storefront category page. It reads a numeric category ID from the query string, loads
' that category through CatalogServices, and fills the meta tags, title, heading, description and
' banner from it. Products for the current page are fetched in the chosen sort order and added to
' a placeholder as per-product display controls laid out in an HTML table. Child categories follow
' on the first page or the view-all page. Page_Load keeps the category ID and page number in
' ViewState and remembers the last category, page and sort order in Session, so pager links and
' the sort redirect return to the same page. GeneratePager builds the page links as raw HTML in a
' label.
Imports System.Web.UI
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.UIControls
Imports TorriTra.IXNOTRO.Core

''' <summary>
''' PageTitle, set below through Me, is a member inherited from BaseStorePage.
''' </summary>
Public Class category1
    Inherits BaseStorePage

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
    ''' Controls declared by the page markup; Page_Load and LoadCategory fill them, and the two
    ''' placeholders receive controls created at run time.
    ''' </summary>
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lblCategoryName As System.Web.UI.WebControls.Label
    Protected WithEvents CategoryDescription As System.Web.UI.WebControls.Label
    Protected WithEvents lblRecordsFound As System.Web.UI.WebControls.Label
    Protected WithEvents ProductPlaceholder As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents imgBanner As System.Web.UI.WebControls.Image
    Protected WithEvents DataList1 As System.Web.UI.WebControls.DataList
    Protected WithEvents SubCategoryPlaceHolder As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents lblPager As System.Web.UI.WebControls.Label
    Protected WithEvents lblSorter As System.Web.UI.WebControls.Label
    Protected WithEvents lstSort As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents Header1 As TorriTra.IXNOTRO.Core.UIControls.Header

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Defaults are set only on the first request; on postbacks ViewState already carries the
        ' category ID and page number. The ID is stored as the query-string text, so later
        ' comparisons with numbers rely on late-bound conversion.
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            CSSTag1.StyleSheetUrl = PersonalizationServices.GetPersonalizedStyleSheet
            Me.PageTitle = "Category"
            ViewState("CategoryID") = -1
            ViewState("CurrentPage") = 1
            ' Request.Params lookups are case-insensitive, so the lowercase categoryid used in the
            ' pager links still matches here.
            If Request.Params("CategoryID") <> Nothing AndAlso IsNumeric(Request.Params("CategoryID")) Then
                'note that this is url decoded for us.
                ViewState("CategoryID") = Request.Params("CategoryID")
            End If
            ' Restores the dropdown to the sort kept in Session; on a first visit Session gets
            ' 9999, which LoadCategory later casts to CategorySortOrder.
            If Not Session("CategorySortOrder") Is Nothing Then
                lstSort.SelectByValue(Session("CategorySortOrder"))
            Else
                Session("CategorySortOrder") = 9999
            End If
        End If

        ' Runs on every request, postbacks included, because the product and subcategory controls
        ' are added dynamically and must be rebuilt each time. An absent or non-numeric ID leaves
        ' -1, which lands here.
        If ViewState("CategoryID") < 1 Then
            'invalid category
            msg.ShowError("Unable to load category ID " & ViewState("CategoryID"))
        Else

            If Not Session("LastCategoryID") Is Nothing Then
                Dim LastCategoryID As Integer = CType(Session("LastCategoryID"), Integer)
                Dim CurrentCategoryID As Integer = CType(ViewState("CategoryID"), Integer)
                ' StartPage is honored only when the last category rendered in this session is
                ' this one, so on a first visit the page stays at 1 even if StartPage is given.
                ' Pager links and the sort redirect still work because LoadCategory records
                ' LastCategoryID before they can be clicked.
                If LastCategoryID = CurrentCategoryID Then
                    'we've been to this page before

                    If Not Request.Params("StartPage") Is Nothing AndAlso IsNumeric(Request.Params("StartPage")) Then
                        ' Storing StartPage in Session, not ViewState, means the page is also
                        ' remembered when the category is revisited without the parameter.
                        Session("LastCategoryPage") = Request.Params("StartPage")
                    End If

                    If Not Session("LastCategoryPage") Is Nothing Then
                        ViewState("CurrentPage") = Session("LastCategoryPage")
                    End If


                End If
            End If

            LoadCategory()

        End If

    End Sub

    ''' <summary>
    ''' Builds the page body for ViewState("CategoryID"). Any exception in the outer Try is logged
    ''' through EventLog and swallowed, so the page shows whatever controls were added before it.
    ''' </summary>
    Private Sub LoadCategory()
        Dim c As Catalog.Category = CatalogServices.Categories.GetCategory(CType(ViewState("CategoryID"), Integer))

        Try
            If c Is Nothing Then
                'bad category data returned
                msg.ShowError("Unable to load category ID " & ViewState("CategoryID"))
            Else

                Try
                    ' Header errors are caught separately so they do not stop the rest of the
                    ' page. A subcategory highlights its parent's tab; a top-level category
                    ' (ParentID 0 or less) highlights its own.
                    If Not Header1 Is Nothing Then
                        If c.ParentID > 0 Then
                            Header1.ActiveTab = c.ParentID
                        Else
                            Header1.ActiveTab = c.ID
                        End If
                    End If
                Catch ex As Exception
                    'main menu missing, or background images missing or whatever. Give active tab a miss
                    Trace.Write("Couldn't locate MainMenu1 to set Active Tab")
                    'Skip setting the active tab
                End Try


                'Keywords and description
                If c.MetaKeywords.Trim.Length > 0 Then
                    ' Category values replace the site-wide defaults only when they contain more
                    ' than whitespace.
                    MetaKeywordsControl.Content = c.MetaKeywords
                End If
                If c.MetaDescription.Trim.Length > 0 Then
                    MetaDescriptionControl.Content = c.MetaDescription
                End If

                'TITLE
                '-------------------------------------------
                If c.MetaTitle.Trim.Length > 0 Then
                    PageTitle = c.MetaTitle.Trim
                Else
                    PageTitle = c.Name
                End If

                'NAME/HEADING
                '---------------------------------------------
                If Not c.ShowTitle Then
                    lblCategoryName.Visible = False
                Else
                    lblCategoryName.Visible = True
                    lblCategoryName.Text = c.Name
                End If

                'DESCRIPTION
                '-------------------------------------------
                If c.ShowDescription Then
                    If c.Description.Trim.Length > 0 Then
                        CategoryDescription.Visible = True
                        CategoryDescription.Text = c.Description
                    Else
                        CategoryDescription.Visible = False
                    End If
                Else
                    CategoryDescription.Visible = False
                End If

                'BANNER
                '-------------------------------------------
                If c.BannerImageURL.Trim.Length > 0 Then
                    imgBanner.ImageUrl = c.BannerImageURL
                    imgBanner.Visible = True
                Else
                    imgBanner.Visible = False
                End If
                ' Page 0 is the view-all mode and is left alone; only negative values are reset to
                ' 1.
                If ViewState("CurrentPage") < 0 Then
                    ViewState("CurrentPage") = 1
                End If

                Dim itemCount As Integer = 0
                ' itemCount starts at 0 and is passed to GetProducts along with the page and the
                ' Session sort order. The page count and the found line use whatever value it
                ' holds after this call.
                Dim DT As DataTable = CatalogServices.Categories.GetProducts(c, CType(ViewState("CurrentPage"), Integer), itemCount, CType(Session("CategorySortOrder"), CategorySortOrder))

                Dim pageCount As Integer = 1
                ' View-all shows everything on one page, so the count is fixed at 1 without
                ' dividing by PageSize.
                If ViewState("CurrentPage") = 0 Then
                    pageCount = 1
                Else
                    pageCount = CalculateTotalPages(itemCount, c)
                End If

                If ViewState("CurrentPage") > pageCount Then
                    ' A page beyond the end, for example from an old link, is pulled back to the
                    ' last page. With no items pageCount is 0, so Math.Max keeps it at 1.
                    ViewState("CurrentPage") = Math.Max(pageCount, 1)
                End If

                ' The pager is hidden for a single page but stays visible in view-all mode, so the
                ' link back to the paged view still appears.
                If pageCount < 2 And ViewState("CurrentPage") <> 0 Then
                    lblPager.Visible = False
                Else
                    lblPager.Visible = True
                End If

                'handle the line saying x items found
                If itemCount = 1 Then
                    lblRecordsFound.Text = itemCount & " " & Content.SiteTerms.GetTerm("ItemFound")
                Else
                    lblRecordsFound.Text = itemCount & " " & Content.SiteTerms.GetTerm("ItemsFound")
                End If

                GeneratePager(ViewState("CurrentPage"), pageCount, c.ID)

                'Number of columns to display in
                Dim displayColumns As Integer = 1
                displayColumns = c.DisplayColumns

                ' The table is opened and closed only when there are rows, so an empty category
                ' renders no table.
                If DT.Rows.Count > 0 Then
                    ProductPlaceholder.Controls.Add(New LiteralControl("<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>"))
                End If
                For counter As Integer = 0 To DT.Rows.Count - 1
                    ProductPlaceholder.Controls.Add(New LiteralControl("<td>"))
                    'display single product 
                    Select Case c.DisplayType
                        ' Only the three listed display types add a control; any other value
                        ' leaves an empty cell.
                        Case CategoryDisplayType.Detail
                            Dim detailProduct As New DetailProductDisplay
                            detailProduct.ProductID = DT.Rows(counter)("id")
                            ProductPlaceholder.Controls.Add(detailProduct)
                            detailProduct = Nothing
                        Case CategoryDisplayType.Single
                            Dim singleProduct As New SingleProductDisplay
                            singleProduct.ProductID = DT.Rows(counter)("id")
                            ProductPlaceholder.Controls.Add(singleProduct)
                            singleProduct = Nothing
                        Case CategoryDisplayType.List
                            'display in a list
                            Dim listProduct As ListProductDisplay
                            'aternate class for even/odd
                            If counter Mod 2 = 0 Then
                                'even
                                listProduct = New ListProductDisplay(WebControls.ListItemType.Item)
                            Else
                                'odd
                                listProduct = New ListProductDisplay(WebControls.ListItemType.AlternatingItem)
                            End If

                            listProduct.ProductID = DT.Rows(counter)("id")
                            ProductPlaceholder.Controls.Add(listProduct)
                            listProduct = Nothing
                    End Select

                    ProductPlaceholder.Controls.Add(New LiteralControl("</td>"))
                    'do we wrap lines
                    If (counter + 1) Mod displayColumns = 0 Then
                        ' A row closes after every displayColumns cells. With 3 columns and 7
                        ' products, rows break after the 3rd and 6th, and the last row holds one
                        ' cell. When the count is an exact multiple, an empty row is opened just
                        ' before the table closes. A DisplayColumns of 0 makes Mod throw, which
                        ' the outer Catch logs.
                        ProductPlaceholder.Controls.Add(New LiteralControl("</tr><tr>"))
                    End If

                Next
                If DT.Rows.Count > 0 Then
                    ProductPlaceholder.Controls.Add(New LiteralControl("</tr></table>"))
                End If

                ' Recorded only after a full render; Page_Load compares LastCategoryID to decide
                ' whether StartPage and the remembered page apply.
                Session("LastCategoryID") = c.ID
                Session("LastCategoryPage") = ViewState("CurrentPage")

                ' Subcategories reuse the category's own column count and display type.
                loadSubCategories(c.ID, c.ParentID, displayColumns, c.DisplayType)

            End If

        Catch ex As Exception
            EventLog.LogEvent(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Ceiling division of itemCount by the category's PageSize. 23 items at 10 per page gives 23 \
    ''' 10 = 2 with remainder 3, so 3 pages; 20 items gives exactly 2; 0 items gives 0. A PageSize
    ''' of 0 throws DivideByZeroException, which reaches LoadCategory's Catch.
    ''' </summary>
    Private Function CalculateTotalPages(ByVal itemCount As Integer, ByRef c As Category) As Integer
        Dim recordsPerPage As Integer
        Dim ds As Integer
        Dim remainder As Integer
        ds = itemCount
        recordsPerPage = c.PageSize
        ' The backslash operator is already integer division, so Math.Floor leaves the result
        ' unchanged.
        CalculateTotalPages = CType(Math.Floor(ds \ recordsPerPage), Integer)
        remainder = ds Mod recordsPerPage
        If remainder > 0 Then CalculateTotalPages = CalculateTotalPages + 1

    End Function

    ''' <summary>
    ''' Runs only when the site setting allows it and the visitor is on page 1 or on view-all page
    ''' 0. Hidden children are removed first, then laid out with the same table and column wrapping
    ''' as the products.
    ''' </summary>
    Private Sub loadSubCategories(ByVal categoryID As Integer, ByVal parentID As Integer, ByVal displayColumns As Integer, ByVal displayType As CategoryDisplayType)
        ''only show subcats on the first page 

        If WebAppSettings.ShowSubCategoriesWithProducts AndAlso (ViewState("CurrentPage") = 1 Or ViewState("CurrentPage") = 0) Then
            Dim DT As DataTable = CatalogServices.Categories.ListChildCategories(categoryID)
            StripHidden(DT)

            If DT.Rows.Count > 0 Then
                SubCategoryPlaceHolder.Controls.Add(New LiteralControl("<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>"))
            End If
            For counter As Integer = 0 To DT.Rows.Count - 1
                SubCategoryPlaceHolder.Controls.Add(New LiteralControl("<td>"))
                'display single category 
                Select Case displayType
                    Case CategoryDisplayType.Single
                        Dim sdc As New SingleCategoryDisplay
                        sdc.CategoryID = DT.Rows(counter)("id")
                        SubCategoryPlaceHolder.Controls.Add(sdc)
                        sdc = Nothing
                    ' Every display type other than Single, Detail included, uses the list control
                    ' with alternating item styles.
                    Case Else 'List
                        'display in a list
                        Dim ldc As ListCategoryDisplay
                        'aternate class for even/odd
                        If counter Mod 2 = 0 Then
                            'even
                            ldc = New ListCategoryDisplay(WebControls.ListItemType.Item)
                        Else
                            'odd
                            ldc = New ListCategoryDisplay(WebControls.ListItemType.AlternatingItem)
                        End If

                        ldc.CategoryID = DT.Rows(counter)("id")
                        SubCategoryPlaceHolder.Controls.Add(ldc)
                        ldc = Nothing
                End Select

                SubCategoryPlaceHolder.Controls.Add(New LiteralControl("</td>"))
                'do we wrap lines
                If (counter + 1) Mod displayColumns = 0 Then
                    SubCategoryPlaceHolder.Controls.Add(New LiteralControl("</tr><tr>"))
                End If

            Next
            If DT.Rows.Count > 0 Then
                SubCategoryPlaceHolder.Controls.Add(New LiteralControl("</tr></table>"))
            End If

            DT = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Marks each row whose Hidden column equals 1 as deleted, and AcceptChanges then removes those
    ''' rows, so the caller's loop sees only visible rows. Deleting while looping by index works on
    ''' rows in Unchanged state, because Delete only marks them until AcceptChanges. Errors are
    ''' logged and swallowed.
    ''' </summary>
    Private Sub StripHidden(ByRef dt As DataTable)
        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i)("Hidden") = 1 Then
                    dt.Rows(i).Delete()
                End If
            Next
            dt.AcceptChanges()
        Catch ex As Exception
            EventLog.LogEvent(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fires after Page_Load on the postback. The redirect makes the next request a fresh GET, so
    ''' Page_Load rebuilds the list with the new Session sort order. Startpage keeps the current
    ''' page, since LastCategoryID already matches.
    ''' </summary>
    Private Sub lstSort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSort.SelectedIndexChanged
        Session("CategorySortOrder") = lstSort.SelectedValue
        Dim url As String = "category.aspx?categoryID=" & ViewState("CategoryID")
        url += "&startpage=" & ViewState("CurrentPage")
        Response.Redirect(url)
    End Sub

    'Limited voodoo - don't touch
    Private Sub GeneratePager(ByVal currentPage As Integer, ByVal pageCount As Integer, ByVal categoryID As Integer)
        ' Builds the pager as HTML text: an optional previous link, a window of page numbers two
        ' either side of the current page, "..." links that jump five pages, an optional next link
        ' and a view-all link with startpage=0. Example: page 8 of 20 gives previous to 7, "..."
        ' to 3, 6 7 8 9 10, "..." to 13, then next to 9.
        Dim startRange As Integer
        Dim endRange As Integer
        Dim indexStartRange As Integer
        Dim indexEndRange As Integer
        Dim blockIncrement As Integer
        Dim indexIncrement As Integer
        Dim counter As Integer

        'Reset the pager
        lblPager.Text = ""

        'show view all page?
        If currentPage = 0 Then
            'display add'l page selection links

            lblPager.Text &= "<a href=""category.aspx?categoryid=" & categoryID & "&startpage=1"">" & Content.SiteTerms.GetTerm("ViewByPages") & "</a>"
            ' In view-all mode only the link back to page 1 is shown.
            Exit Sub
        End If

        'show previous link
        If WebAppSettings.PagerShowNextLast AndAlso currentPage > 1 Then
            lblPager.Text &= "<a href=category.aspx?categoryid=" & categoryID & "&startpage=" & currentPage - 1 & ">" & WebAppSettings.PagerLast & "</a>"
        End If

        lblPager.Text &= WebAppSettings.PagerPrefix


        blockIncrement = 2 'this is the "background" number showing in the pager
        indexIncrement = 5 'this is the "more" number showing as forward/back links


        ' The window is clipped to 1 and pageCount. The jump targets below are clipped the same
        ' way, using a distance of 5.
        If currentPage <= blockIncrement Then
            startRange = 1
        Else
            startRange = currentPage - blockIncrement
        End If
        If currentPage >= pageCount - blockIncrement Then
            endRange = pageCount
        Else
            endRange = currentPage + blockIncrement
        End If

        'index pager
        If currentPage <= indexIncrement Then
            indexStartRange = 1
        Else
            indexStartRange = currentPage - indexIncrement
        End If
        If currentPage >= pageCount - indexIncrement Then
            indexEndRange = pageCount
        Else
            indexEndRange = currentPage + indexIncrement
        End If

        'show some pages before
        If startRange > 1 Then
            ' The back jump appears only when the window does not reach page 1.
            lblPager.Text &= "<a href=category.aspx?categoryid=" & categoryID & "&startpage=" & indexStartRange & ">" & "..." & "</a>"
            lblPager.Text &= WebAppSettings.PagerSpacer
        End If

        'Display pages
        For counter = startRange To endRange

            If currentPage = counter Then
                'same page
                lblPager.Text &= "<span class=""CurrentPage"">" & counter.ToString & "</span>"
            Else
                'different page                    
                lblPager.Text &= "<a href=category.aspx?categoryid=" & categoryID & "&startpage=" & counter & ">" & counter & "</a>"
            End If

            'spacer
            If counter < pageCount Then
                ' No spacer follows the final page.
                lblPager.Text &= WebAppSettings.PagerSpacer
            End If
        Next

        'Display rest of pages
        If endRange < pageCount Then
            ' The forward jump appears only when the window stops short of the final page.
            lblPager.Text &= "<a href=category.aspx?categoryid=" & categoryID & "&startpage=" & indexEndRange & ">" & "..." & "</a>"
        End If

        lblPager.Text &= WebAppSettings.PagerSuffix

        'show next link
        If WebAppSettings.PagerShowNextLast AndAlso currentPage < pageCount Then
            lblPager.Text &= "<a href=category.aspx?categoryid=" & categoryID & "&startpage=" & currentPage + 1 & ">" & WebAppSettings.PagerNext & "</a>"
        End If

        ' Always appended, even for a single page, although LoadCategory hides the label in that
        ' case.
        lblPager.Text &= "<a href=""category.aspx?categoryid=" & categoryID & "&startpage=0"">" & Content.SiteTerms.GetTerm("ViewAll") & "</a>"
    End Sub


End Class
