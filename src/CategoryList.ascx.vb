Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Catalog
Imports System.Text


''' <summary>
''' Renders the current category as a nested list, among its sibling categories and with its own
''' children beneath it.
''' </summary>
Public MustInherit Class CategoryList
    Inherits System.Web.UI.UserControl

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

    Protected WithEvents TitleLabel As System.Web.UI.WebControls.Label
    Protected WithEvents lblCategoryTree As System.Web.UI.WebControls.Label

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            TitleLabel.Text = Content.SiteTerms.GetTerm("Categories")
            lblCategoryTree.Text = ""
            LoadCategories()
        End If
    End Sub

    Private Sub LoadCategories()
        'Expand out to one level up from the current category
        Dim CategoryID As Integer = 0
        'Actual category page uses parameter on url
        If Not Request.Params("categoryID") Is Nothing Then
            ' Request.Params covers the query string, form, cookies and server variables. Its
            ' lookup ignores case, so the check and the read find the same key.
            Integer.TryParse(Request.Params("CategoryID"), CategoryID)
            'Product Page uses session
        ElseIf Not Session("LastCategoryID") Is Nothing Then
            CategoryID = CInt(Session("LastCategoryID"))
        End If
        ' Negative IDs are treated as 0.
        If CategoryID < 0 Then
            CategoryID = 0
        End If

        Dim ds As DataSet
        Dim sb As New StringBuilder
        ds = CatalogServices.Categories.ListNeighborCategories(CategoryID)
        ' Hidden rows are removed from each returned table before any rendering.
        If ds.Tables.Count > 0 Then StripHidden(ds.Tables(0))
        If ds.Tables.Count > 1 Then StripHidden(ds.Tables(1))
        If ds.Tables.Count > 2 Then StripHidden(ds.Tables(2))

        ' At least a second table is needed to render anything; otherwise the label is set to an
        ' empty string.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 1 Then
            sb.Append("<ul>")
            For i As Integer = 0 To ds.Tables(1).Rows.Count - 1
                ' Only the row matching CategoryID gets the CurrentCategory class and is expanded
                ' with the children from the third table.
                If ds.Tables(1).Rows(i).Item("ID") = CategoryID Then
                    sb.Append("<li><span class=""CurrentCategory"">")
                    sb.Append(CatalogServices.Categories.GenerateCategoryLinkTag(CInt(ds.Tables(1).Rows(i).Item("id")), CStr(ds.Tables(1).Rows(i).Item("name")), CInt(ds.Tables(1).Rows(i).Item("CustomPageOn")), CStr(ds.Tables(1).Rows(i).Item("CustomPageURL")), CInt(ds.Tables(1).Rows(i).Item("CustomPageNewWindow"))))
                    sb.Append("</span>")
                    'only show children of the current category
                    If ds.Tables.Count > 2 AndAlso ds.Tables(2).Rows.Count > 0 Then
                        sb.Append("<ul>")
                        For j As Integer = 0 To ds.Tables(2).Rows.Count - 1
                            sb.Append("<li><span class=""SubCategory"">")
                            sb.Append(CatalogServices.Categories.GenerateCategoryLinkTag(CInt(ds.Tables(2).Rows(j).Item("id")), CStr(ds.Tables(2).Rows(j).Item("name")), CInt(ds.Tables(2).Rows(j).Item("CustomPageOn")), CStr(ds.Tables(2).Rows(j).Item("CustomPageURL")), CInt(ds.Tables(2).Rows(j).Item("CustomPageNewWindow"))))
                            sb.Append("</span></li>")
                        Next
                        sb.Append("</ul>")
                    End If
                    sb.Append("</li>")
                Else
                    sb.Append("<li><span class=""OtherCategory"">")
                    sb.Append(CatalogServices.Categories.GenerateCategoryLinkTag(CInt(ds.Tables(1).Rows(i).Item("id")), CStr(ds.Tables(1).Rows(i).Item("name")), CInt(ds.Tables(1).Rows(i).Item("CustomPageOn")), CStr(ds.Tables(1).Rows(i).Item("CustomPageURL")), CInt(ds.Tables(1).Rows(i).Item("CustomPageNewWindow"))))
                    sb.Append("</span></li>")
                End If
            Next
            sb.Append("</ul>")
        End If
        lblCategoryTree.Text = sb.ToString

    End Sub
    ''' <summary>
    ''' Delete only marks a row that was already accepted, so the loop's indexes do not shift.
    ''' AcceptChanges then drops the marked rows. Any error is logged, and AcceptChanges still
    ''' runs.
    ''' </summary>
    Private Sub StripHidden(ByRef dt As DataTable)
        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i).Item("Hidden") = 1 Then
                    dt.Rows(i).Delete()
                End If
            Next
        Catch ex As Exception
            EventLog.LogEvent(ex)
        Finally
            dt.AcceptChanges()
        End Try
    End Sub
End Class
