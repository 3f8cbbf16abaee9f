' Provides a user control that searches members by email, first name, last name or username and
' shows the matches in a paged grid. A caller reads the checked rows through SelectedUsers. The
' keyword, search type and current page are stored in session. A later first load restores them
' through LoadLastSearch and reruns the search. The Find button, page changes and that restore all
' go through DoSearch, which picks the search call, and ProcessResults, which binds the first
' returned table and writes the session values back.
Imports TorriTra.IXNOTRO.Core

Public Class UserPicker
    Inherits System.Web.UI.UserControl

    Protected WithEvents btnFind As System.Web.UI.WebControls.ImageButton
    Protected WithEvents KeywordField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstSearchType As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents dgUsers As System.Web.UI.WebControls.DataGrid
    Protected WithEvents OuterDiv As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Caps the number of rows asked for by every search call; defaults to 200.
    ''' </summary>
    Dim _MaxResults As Integer = 200
    Property MaxResults() As Integer
        Get
            Return _MaxResults
        End Get
        Set(ByVal Value As Integer)
            _MaxResults = Value
        End Set
    End Property

    ''' <summary>
    ''' When the session entry is missing, the getter falls through and returns 0. The code shown
    ''' only ever uses the setter.
    ''' </summary>
    Private Property SearchPage() As Integer
        Get
            If Not (Session("UserPickerCurrentPage") Is Nothing) Then
                Return CType(Session("UserPickerCurrentPage"), Integer)
            End If
        End Get
        Set(ByVal Value As Integer)
            Session("UserPickerCurrentPage") = Value
        End Set
    End Property

    Dim _BoxWidth As Integer = 400
    ''' <summary>
    ''' Set this before the control's Load, because Page_Load copies the width and height into the
    ''' div's style at that point.
    ''' </summary>
    Property BoxWidth() As Integer
        Get
            Return _BoxWidth
        End Get
        Set(ByVal Value As Integer)
            _BoxWidth = Value
        End Set
    End Property

    Dim _BoxHeight As Integer = 200
    Property BoxHeight() As Integer
        Get
            Return _BoxHeight
        End Get
        Set(ByVal Value As Integer)
            _BoxHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' SelectedIndexes are row positions on the page now bound, mapped through DataKeys to each
    ''' row's key. Column 0 must be a RowSelectorColumn or the cast fails.
    ''' </summary>
    ReadOnly Property SelectedUsers() As ArrayList
        Get
            Dim SelectedUsersArray As New ArrayList
            Dim s As MetaBuilders.WebControls.RowSelectorColumn = CType(dgUsers.Columns(0), MetaBuilders.WebControls.RowSelectorColumn)
            Dim Index As Integer
            For Each Index In s.SelectedIndexes()
                SelectedUsersArray.Add(dgUsers.DataKeys(Index))
            Next Index
            Return SelectedUsersArray
        End Get
    End Property

#End Region

#Region " Public Methods "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not (Page.IsPostBack) Then
            LoadLastSearch()
        End If
        ' Removing the attribute first makes each load replace the style rather than add a second
        ' one. With the defaults, the style reads "WIDTH: 400px; HEIGHT: 200px".
        Me.OuterDiv.Attributes.Remove("Style")
        Me.OuterDiv.Attributes.Add("style", "OVERFLOW: scroll; WIDTH: " & _BoxWidth & "px; HEIGHT: " & _BoxHeight & "px; BACKGROUND-COLOR: #ffffff;")
    End Sub

    ''' <summary>
    ''' The keyword, type and page are restored before DoSearch, because DoSearch reads the text box
    ''' and drop-down and binds at the grid's CurrentPageIndex.
    ''' </summary>
    Public Sub LoadLastSearch()
        If Not (Session("UserPickerKeyword") Is Nothing) Then
            KeywordField.Text = CType(Session("UserPickerKeyword"), String)
        End If
        If Not (Session("UserPickerType") Is Nothing) Then
            lstSearchType.SelectByValue(CType(Session("UserPickerType"), String))
        End If
        If Not (Session("UserPickerCurrentPage") Is Nothing) Then
            dgUsers.CurrentPageIndex = CType(Session("UserPickerCurrentPage"), Integer)
        End If
        DoSearch()
    End Sub

#End Region

#Region " Private Methods "

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnFind.Click
        ' A new search starts on the first page, so a page index left over from an earlier, longer
        ' result is not reused.
        dgUsers.CurrentPageIndex = 0
        DoSearch()
    End Sub

    Private Sub DoSearch()
        Dim searchOption As String
        searchOption = lstSearchType.SelectedValue
        ' Any other value, such as an empty selection, runs no search and leaves the grid as it
        ' was.
        If searchOption = "Email" Then
            ProcessResults(MembershipServices.SearchForUsersByEmail(KeywordField.Text.Trim, _MaxResults))
        ElseIf searchOption = "FirstName" Then
            ProcessResults(MembershipServices.SearchForUsersByFirstName(KeywordField.Text.Trim, _MaxResults))
        ElseIf searchOption = "LastName" Then
            ProcessResults(MembershipServices.SearchForUsersByLastName(KeywordField.Text.Trim, _MaxResults))
        ElseIf searchOption = "Username" Then
            ProcessResults(MembershipServices.SearchForUsersByUsername(KeywordField.Text.Trim, _MaxResults))
        End If
    End Sub

    ''' <summary>
    ''' The session values are written only when a table comes back, so a search with no table keeps
    ''' the previously remembered search.
    ''' </summary>
    Private Sub ProcessResults(ByRef ds As DataSet)
        Dim dt As DataTable
        If ds.Tables.Count > 0 Then
            dt = ds.Tables(0)
        End If
        If Not (dt Is Nothing) Then
            dgUsers.DataSource = dt
            dgUsers.DataBind()
            Session("UserPickerType") = lstSearchType.SelectedValue
            Session("UserPickerKeyword") = KeywordField.Text.Trim
            ' Recording the page lets LoadLastSearch reopen the grid on the same page.
            SearchPage = dgUsers.CurrentPageIndex
        End If
        dt = Nothing
    End Sub

#End Region

#Region " Paging Logic "

    Private Sub dgUsers_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgUsers.PageIndexChanged
        ' The session page and the grid's page are both set before rebinding. For example,
        ' clicking the third pager link gives NewPageIndex 2, and both become 2.
        SearchPage = e.NewPageIndex
        dgUsers.CurrentPageIndex = e.NewPageIndex
        DoSearch()
    End Sub

#End Region

End Class
