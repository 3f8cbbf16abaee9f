' Runs a product keyword search and renders one page of results with a numbered pager. On the
' first, non-postback load, Page_Load reads the keyword and page number from the query string and
' the sort order from session state. ShowResults then fetches the matches, clamps the page, builds
' the pager through GeneratePager, trims the table to that page with TrimDataTable, and adds one
' display control per product into a grid. Searching and re-sorting happen on postback, and both
' answer with a redirect back to this page, because results are only built on a non-postback load.
' The session key CategorySortOrder carries the chosen sort across that redirect.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core.UIControls
Imports TorriTra.IXNOTRO.Core.CatalogServices
Imports TorriTra.IXNOTRO.Core.Utilities
Imports TorriTra.IXNOTRO.Core.Content

Public Class search
    Inherits BaseStorePage

#Region " War-Time Variables "

    Protected iCategoryID As Integer = 0
    Protected iStartPage As Integer = 1
    Dim iRecordsPerPage As Integer = 6
    Dim iRecordCount As Integer = 0
    Dim iPageCount As Integer = 0
    Dim iRows As Integer = 3

#End Region

#Region " WebControls Ref "
    Protected WithEvents inKeyword As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnSearch As System.Web.UI.WebControls.ImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents SearchingImage As System.Web.UI.WebControls.Image
    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents ProductPlaceholder As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents TrailHomeLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lblPager As System.Web.UI.WebControls.Label
    Protected WithEvents lblSorter As System.Web.UI.WebControls.Label
    Protected WithEvents lstSort As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents lblRecordsFound As System.Web.UI.WebControls.Label

    Protected WithEvents CSSTag1 As TorriTra.WebControls.CSSTag
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons

#End Region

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
    ''' All work happens on the first load only; on a postback, the button or list handler redirects
    ''' instead, so results are never built on a postback.
    ''' </summary>
    Public Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load


        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            Me.CSSTag1.StyleSheetURL = TorriTra.IXNOTRO.Core.PersonalizationServices.GetPersonalizedStyleSheet
            Me.PageTitle = "Search"
            Me.TitleLabel.Text = SiteTerms.GetTerm("Search")

            btnSearch.ImageUrl = TorriTra.IXNOTRO.Core.ImageHelper.GetThemedButton("Submit.gif")

            ' Page starts at 1 and is replaced by the query value when present. In VB, comparing a
            ' string to Nothing with = treats Nothing as an empty string, so an empty page
            ' parameter also keeps 1. A non-numeric value makes the conversion in ShowResults
            ' throw, which is logged and leaves "No Results".
            ViewState("Keyword") = ""
            ViewState("Page") = 1
            If Not Request.Params("Page") = Nothing Then
                ViewState("Page") = Request.Params("Page")
            End If
            ' This restores a sort chosen earlier into the list, which is how the choice made in
            ' lstSort_SelectedIndexChanged survives its redirect. With no stored choice, the
            ' session gets 9999 but the list keeps its default selection, and that selection is
            ' what ShowResults searches with.
            If Not Session("CategorySortOrder") Is Nothing Then
                lstSort.SelectByValue(Session("CategorySortOrder"))
            Else
                Session("CategorySortOrder") = 9999
            End If
            Session("LastCategoryID") = Nothing
            ' Request.Params looks names up without regard to case, so the lowercase keyword and
            ' page parameters written by the redirects and pager links are found here.
            ViewState("Keyword") = Request.Params("Keyword")
            Me.inKeyword.Text = CStr(ViewState("Keyword"))

            ShowResults()
        End If
    End Sub

    Function ShowResults()
        Try
            ' This text survives only if an exception stops the method before the count is
            ' written; an empty result shows a count of 0 instead.
            Me.lblRecordsFound.Text = "No Results"
            If ViewState("Keyword") Is Nothing Then ViewState("Keyword") = ""
            Dim dt As DataTable = Products.FindProductsByKeyword(ViewState("Keyword"), 200, CType(lstSort.SelectedValue, TorriTra.IXNOTRO.Core.Catalog.CategorySortOrder), False)
            Dim ProductsPerPage As Integer = WebAppSettings.SearchResultsColumns * WebAppSettings.SearchResultsRows
            ' Example: 13 matches with 3 columns and 2 rows give 6 products per page and 3 pages.
            Dim PageCount As Integer = CalculateTotalPages(dt.Rows.Count, ProductsPerPage)
            Dim currentPageNumber As Integer = CType(ViewState("Page"), Integer)
            ' The page is clamped low first and then high, so with no matches PageCount is 0 and
            ' the page ends up 0; TrimDataTable then keeps nothing, which matches the empty table.
            If currentPageNumber < 1 Then currentPageNumber = 1
            If currentPageNumber > PageCount Then currentPageNumber = PageCount
            If dt.Rows.Count = 1 Then
                Me.lblRecordsFound.Text = "1 " & SiteTerms.GetTerm("ItemFound")
            Else
                Me.lblRecordsFound.Text = dt.Rows.Count & " " & SiteTerms.GetTerm("ItemsFound")
            End If

            ' The pager below is still built when hidden.
            If PageCount < 2 Then
                lblPager.Visible = False
            Else
                lblPager.Visible = True
            End If

            GeneratePager(currentPageNumber, PageCount, ViewState("Keyword"))

            '* Need to trim the DataTable to prevent Unwanted products from being rendered
            dt = TrimDataTable(dt, ProductsPerPage, currentPageNumber)


            ' The table wrapper is only written when the page holds at least one product.
            If dt.Rows.Count > 0 Then
                ProductPlaceholder.Controls.Add(New LiteralControl("<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>"))
            End If
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1
                ProductPlaceholder.Controls.Add(New LiteralControl("<td>"))
                Select Case WebAppSettings.SearchResultsDisplayStyle
                    Case CategoryDisplayType.Detail
                        Dim detailDisplay As New DetailProductDisplay
                        detailDisplay.ProductID = dt.Rows(i).Item("id")
                        ProductPlaceholder.Controls.Add(detailDisplay)
                        detailDisplay = Nothing
                    Case CategoryDisplayType.Single
                        Dim singleDisplay As New SingleProductDisplay
                        singleDisplay.ProductID = dt.Rows(i).Item("id")
                        ProductPlaceholder.Controls.Add(singleDisplay)
                        singleDisplay = Nothing
                    Case CategoryDisplayType.List
                        Dim listDisplay As ListProductDisplay
                        ' List rows alternate between Item and AlternatingItem by even and odd
                        ' position on the page.
                        If i Mod 2 = 0 Then
                            listDisplay = New ListProductDisplay(System.Web.UI.WebControls.ListItemType.Item)
                        Else
                            listDisplay = New ListProductDisplay(System.Web.UI.WebControls.ListItemType.AlternatingItem)
                        End If
                        listDisplay.ProductID = dt.Rows(i).Item("id")
                        ProductPlaceholder.Controls.Add(listDisplay)
                        listDisplay = Nothing
                End Select
                ProductPlaceholder.Controls.Add(New LiteralControl("</td>"))

                ' After every SearchResultsColumns cells, the row is closed and a new one opened;
                ' with 3 columns this happens after i = 2 and i = 5.
                If (i + 1) Mod WebAppSettings.SearchResultsColumns = 0 Then
                    ProductPlaceholder.Controls.Add(New LiteralControl("</tr><tr>"))
                End If
            Next
            If dt.Rows.Count > 0 Then
                ProductPlaceholder.Controls.Add(New LiteralControl("</tr></table>"))
            End If
        Catch exc As Exception
            ' Errors are logged and swallowed, so the page still renders whatever controls were
            ' added before the failure.
            EventLog.LogEvent(exc)
        End Try
    End Function

    ''' <summary>
    ''' Ceiling division. For 13 items at 6 per page, Floor(2.17) = 2, plus 1 for the remainder,
    ''' gives 3; 12 items give exactly 2, and 0 items give 0.
    ''' </summary>
    Private Function CalculateTotalPages(ByVal itemCount As Integer, ByVal pageSize As Integer) As Integer
        Dim iItemCount As Integer = itemCount
        Dim totalPages As Integer
        totalPages = Math.Floor(iItemCount / pageSize)
        If iItemCount Mod pageSize > 0 Then totalPages += 1
        Return totalPages
    End Function

    ''' <summary>
    ''' Redirects instead of searching in place, since results are only built on a non-postback
    ''' load; a new search always starts at page 1.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        Response.Redirect("search.aspx?keyword=" & Server.UrlEncode(Me.inKeyword.Text.Trim()) & "&page=1")
    End Sub

    ''' <summary>
    ''' Keeps only one page of rows and returns the same DataTable object it was given, so the
    ''' caller's table changes too. Example: 6 per page and page 2 give first = 6 and last = 11, so
    ''' rows 6 to 11 remain.
    ''' </summary>
    Private Function TrimDataTable(ByVal sourceTable As System.Data.DataTable, ByVal productsPerPage As Integer, ByVal pageNumber As Integer) As System.Data.DataTable
        Dim dt As System.Data.DataTable = sourceTable
        Dim first As Integer = productsPerPage * (pageNumber - 1)
        Dim last As Integer = 0
        last = first + productsPerPage - 1

        For x As Integer = 0 To dt.Rows.Count - 1
            If x < first Or x > last Then
                'If the row is not in the paged range, delete it
                dt.Rows(x).Delete()
            End If
        Next
        ' AcceptChanges commits the deletions made in the loop.
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Stores the new sort in session and reloads the search by redirect. The redirect keeps the
    ''' keyword currently in the text box and the page number held in ViewState, which is the raw
    ''' query value rather than the clamped one.
    ''' </summary>
    Private Sub lstSort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSort.SelectedIndexChanged

        Session("CategorySortOrder") = lstSort.SelectedValue
        Dim sourceUrl As String = "Search.aspx?keyword=" & Server.UrlEncode(Me.inKeyword.Text.Trim())
        sourceUrl += "&page=" & ViewState("Page")
        Response.Redirect(sourceUrl)
    End Sub

    ''' <summary>
    ''' Builds the pager as HTML text in lblPager: an optional previous link, a window of page
    ''' numbers around the current page, "..." links that jump further out, and an optional next
    ''' link.
    ''' </summary>
    Private Sub GeneratePager(ByVal currentPage As Integer, ByVal pageCount As Integer, ByVal keyword As String)
        ' -----------------------------------------------
        'the following is used to generate the pager above the data grid
        ' -----------------------------------------------
        lblPager.Text = ""


        Dim intFirst As Integer
        Dim intLast As Integer
        ' The window shows up to 2 pages either side of the current page, while the "..." links
        ' jump 5 pages from it.
        Dim intLengthOfFirstLast As Integer = 2 ' Don't change this value
        Dim intLengthFirstLast As Integer = 5 ' or this one
        Dim intStart As Integer
        Dim intEnd As Integer


        If WebAppSettings.PagerShowNextLast Then
            If currentPage > 1 Then
                ' The previous-page link is labeled with the PagerLast setting.
                lblPager.Text += "<a href=search.aspx?keyword=" & Server.UrlEncode(ViewState("Keyword")) & "&page=" & (currentPage - 1) & ">" & WebAppSettings.PagerLast & "</a>"
            End If
        End If
        lblPager.Text += WebAppSettings.PagerPrefix

        ' Example for page 8 of 20: the window runs from 6 to 10, intFirst is 3 and intLast is 13,
        ' giving "... 6 7 8 9 10 ..." with the dots leading to pages 3 and 13.
        If Not currentPage <= intLengthOfFirstLast Then
            intStart = (currentPage) - intLengthOfFirstLast
        Else
            intStart = 1
        End If
        ' Near the end, the window stops at pageCount. For page 17 of 20, 17 >= 18 is false, so
        ' intEnd = 19; page 18 gives intEnd = 20.
        If Not currentPage >= pageCount - intLengthOfFirstLast Then
            intEnd = currentPage + intLengthOfFirstLast
        Else
            intEnd = pageCount
        End If

        'last & first - the few digits
        If Not (currentPage) <= intLengthFirstLast Then
            intFirst = (currentPage) - intLengthFirstLast
        Else
            intFirst = 1
        End If
        ' Page 17 of 20 satisfies 17 >= 15, so intLast becomes 20 and the trailing "..." link goes
        ' to the last page.
        If Not (currentPage) >= pageCount - intLengthFirstLast Then
            intLast = (currentPage) + intLengthFirstLast
        Else
            intLast = pageCount
        End If

        ' A leading "..." link appears only when the window does not start at page 1.
        If intStart > 1 Then
            lblPager.Text += "<a href=search.aspx?keyword=" & Server.UrlEncode(ViewState("Keyword")) & "&page=" & intFirst & ">...</a>"
            lblPager.Text += WebAppSettings.PagerSpacer
        End If

        Dim i As Integer
        For i = intStart To intEnd
            If currentPage = i Then
                lblPager.Text += "<span class=""CurrentPage"">" & i.ToString & "</span>"
            Else
                lblPager.Text += "<a href=search.aspx?keyword=" & Server.UrlEncode(ViewState("Keyword")) & "&page=" & i & ">" & i & "</a>"
            End If

            ' No spacer follows the final page number.
            If i < pageCount Then
                lblPager.Text += WebAppSettings.PagerSpacer
            End If
        Next

        ' A trailing "..." link appears only when the window stops before the last page.
        If intEnd < pageCount Then

            lblPager.Text += "<a href=search.aspx?keyword=" & Server.UrlEncode(ViewState("Keyword")) & "&page=" & intLast & ">...</a>"

        End If
        lblPager.Text += WebAppSettings.PagerSuffix

        If WebAppSettings.PagerShowNextLast Then
            ' The next link is left out on the last page.
            If currentPage < pageCount Then
                lblPager.Text += "<a href=search.aspx?keyword=" & Server.UrlEncode(ViewState("Keyword")) & "&page=" & (currentPage + 1) & ">" & WebAppSettings.PagerNext & "</a>"
            End If
        End If


    End Sub

End Class
