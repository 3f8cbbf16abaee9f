' Lists manufacturers in a paged, sortable DataGrid for administrators, filtered by a start and
' end character range, with alphabet links switched on only for letters that have manufacturers.
' Page_Load checks permissions and copies StartCharacter and EndCharacter from the request into
' ViewState. It calls Bind only on the first request. Bind fills in default range values,
' refreshes the letter links, fetches the rows, applies any saved sort and binds the grid. The
' paging, sort and delete handlers change grid or ViewState state and then call Bind again. The
' add and edit handlers redirect to separate pages, so the range and sort kept in ViewState carry
' across postbacks only.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Security

Public Class Users_Manufacturers
    Inherits BaseAdminPage

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'main customer/manufacturers tab, manufacturers maintain
        Dim myPermissions(1) As RolePermission
        ' The array has upper bound 1, so it holds exactly these two permissions, and it is passed
        ' to CheckThisPage before any data is read or bound.
        myPermissions(0) = RolePermission.PeopleTab
        myPermissions(1) = RolePermission.ManufacturersMaintain
        SOLNOROStore.CheckThisPage(myPermissions)

        If Not Page.IsPostBack Then
            '
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            ' The meta tags are set only on the first request and are not assigned again on
            ' postbacks.
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' This runs on postbacks too, so a range present in the request always replaces the one in
        ' ViewState. Request.Params searches form fields, cookies and server variables as well as
        ' the query string.
        If Not Request.Params("StartCharacter") Is Nothing Then
            ViewState("StartCharacter") = Request.Params("StartCharacter")
        End If
        If Not Request.Params("EndCharacter") Is Nothing Then
            ViewState("EndCharacter") = Request.Params("EndCharacter")
        End If
        '
        If Not Page.IsPostBack Then Bind()
        '
    End Sub

    ''' <summary>
    ''' lnkA to lnkZ pair with count indexes 0 to 25 in SetAlphabetStyles, and lnkNumber, declared
    ''' further down, pairs with index 26.
    ''' </summary>
    Protected WithEvents lnkA As HyperLink
    Protected WithEvents lnkB As HyperLink
    Protected WithEvents lnkC As HyperLink
    Protected WithEvents lnkD As HyperLink
    Protected WithEvents lnkE As HyperLink
    Protected WithEvents lnkF As HyperLink
    Protected WithEvents lnkG As HyperLink
    Protected WithEvents lnkH As HyperLink
    Protected WithEvents lnkI As HyperLink
    Protected WithEvents lnkJ As HyperLink
    Protected WithEvents lnkK As HyperLink
    Protected WithEvents lnkL As HyperLink
    Protected WithEvents lnkM As HyperLink
    Protected WithEvents lnkN As HyperLink
    Protected WithEvents lnkO As HyperLink
    Protected WithEvents lnkP As HyperLink
    Protected WithEvents lnkQ As HyperLink
    Protected WithEvents lnkR As HyperLink
    Protected WithEvents lnkS As HyperLink
    Protected WithEvents lnkT As HyperLink
    Protected WithEvents lnkU As HyperLink
    Protected WithEvents lnkV As HyperLink
    Protected WithEvents lnkW As HyperLink
    Protected WithEvents lnkX As HyperLink
    Protected WithEvents lnkY As HyperLink
    Protected WithEvents lnkZ As HyperLink
    Protected WithEvents lnkAll As HyperLink
    Protected WithEvents lblUsers As Label
    Protected WithEvents AddUserButton As ImageButton
    Protected WithEvents dgUsers As DataGrid
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lnkNumber As HyperLink

    Public Sub Bind()
        '
        ' purpose: to get all the records from the user table
        '    and bind to the grid display
        '
        If ViewState("StartCharacter") Is Nothing Then
            ' The defaults apply only when neither the request nor an earlier request supplied a
            ' range. They are stored in ViewState so later postbacks reuse the same range.
            ViewState("StartCharacter") = "A"
        End If
        If ViewState("EndCharacter") Is Nothing Then
            ViewState("EndCharacter") = "ZZZZZZZZ"
        End If
        ' Letter link states come from their own count call rather than from myData, so every bind
        ' refreshes them whatever range is selected.
        SetAlphabetStyles()
        Dim myData As DataTable
        ' The ViewState values are passed as they are, which is the request strings or the
        ' defaults set above.
        myData = ContactServices.Manufacturers.ListManufacturersAlphabetical(ViewState("StartCharacter"), ViewState("EndCharacter"))
        '
        lblUsers.Text = myData.Rows.Count & " manufacturers found"
        '
        If Not ViewState("SortExpression") Is Nothing Then myData.DefaultView.Sort = CStr(ViewState("SortExpression"))
        ' Binding a DataTable goes through its DefaultView, so the Sort set just above controls
        ' the row order. The grid's CurrentPageIndex then picks which slice is shown.
        dgUsers.DataSource = myData
        dgUsers.DataBind()
        '
    End Sub

    Public Sub SetAlphabetStyles()
        ' The array must have at least 27 entries, or the index 26 lookup throws. Each link is
        ' enabled exactly when its count is above zero, for example myCount(2) = 0 disables lnkC.
        Dim myCount() As Integer = ContactServices.Manufacturers.ListManufacturersAlphabeticalCount
        '
        'A
        If myCount(0) > 0 Then
            lnkA.Enabled = True
        Else
            lnkA.Enabled = False
        End If
        'B
        If myCount(1) > 0 Then
            lnkB.Enabled = True
        Else
            lnkB.Enabled = False
        End If
        'C
        If myCount(2) > 0 Then
            lnkC.Enabled = True
        Else
            lnkC.Enabled = False
        End If
        'D
        If myCount(3) > 0 Then
            lnkD.Enabled = True
        Else
            lnkD.Enabled = False
        End If
        'E
        If myCount(4) > 0 Then
            lnkE.Enabled = True
        Else
            lnkE.Enabled = False
        End If
        'F
        If myCount(5) > 0 Then
            lnkF.Enabled = True
        Else
            lnkF.Enabled = False
        End If
        'G
        If myCount(6) > 0 Then
            lnkG.Enabled = True
        Else
            lnkG.Enabled = False
        End If
        'H
        If myCount(7) > 0 Then
            lnkH.Enabled = True
        Else
            lnkH.Enabled = False
        End If
        'I
        If myCount(8) > 0 Then
            lnkI.Enabled = True
        Else
            lnkI.Enabled = False
        End If
        'J
        If myCount(9) > 0 Then
            lnkJ.Enabled = True
        Else
            lnkJ.Enabled = False
        End If
        'K
        If myCount(10) > 0 Then
            lnkK.Enabled = True
        Else
            lnkK.Enabled = False
        End If
        'L
        If myCount(11) > 0 Then
            lnkL.Enabled = True
        Else
            lnkL.Enabled = False
        End If
        'M
        If myCount(12) > 0 Then
            lnkM.Enabled = True
        Else
            lnkM.Enabled = False
        End If
        'N
        If myCount(13) > 0 Then
            lnkN.Enabled = True
        Else
            lnkN.Enabled = False
        End If
        'O
        If myCount(14) > 0 Then
            lnkO.Enabled = True
        Else
            lnkO.Enabled = False
        End If
        'P
        If myCount(15) > 0 Then
            lnkP.Enabled = True
        Else
            lnkP.Enabled = False
        End If
        'Q
        If myCount(16) > 0 Then
            lnkQ.Enabled = True
        Else
            lnkQ.Enabled = False
        End If
        'R
        If myCount(17) > 0 Then
            lnkR.Enabled = True
        Else
            lnkR.Enabled = False
        End If
        'S
        If myCount(18) > 0 Then
            lnkS.Enabled = True
        Else
            lnkS.Enabled = False
        End If
        'T
        If myCount(19) > 0 Then
            lnkT.Enabled = True
        Else
            lnkT.Enabled = False
        End If
        'U
        If myCount(20) > 0 Then
            lnkU.Enabled = True
        Else
            lnkU.Enabled = False
        End If
        'V
        If myCount(21) > 0 Then
            lnkV.Enabled = True
        Else
            lnkV.Enabled = False
        End If
        'W
        If myCount(22) > 0 Then
            lnkW.Enabled = True
        Else
            lnkW.Enabled = False
        End If
        'X
        If myCount(23) > 0 Then
            lnkX.Enabled = True
        Else
            lnkX.Enabled = False
        End If
        'Y
        If myCount(24) > 0 Then
            lnkY.Enabled = True
        Else
            lnkY.Enabled = False
        End If
        'Z
        If myCount(25) > 0 Then
            lnkZ.Enabled = True
        Else
            lnkZ.Enabled = False
        End If
        'Number
        If myCount(26) > 0 Then
            lnkNumber.Enabled = True
        Else
            lnkNumber.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Only the page index changes here. Bind rereads the range and sort from ViewState, so the new
    ''' page keeps the same filter and order.
    ''' </summary>
    Public Sub dgUsers_PageIndexChanged(
                  ByVal sender As Object,
                  ByVal e As DataGridPageChangedEventArgs) Handles dgUsers.PageIndexChanged


        ' Set CurrentPageIndex to the page the user clicked.
        dgUsers.CurrentPageIndex = e.NewPageIndex

        ' Rebind the DataGrid.
        Bind()

    End Sub 'dgUsers_PageIndexChanged

    ''' <summary>
    ''' Passing True ends the current response, so nothing after the redirect runs for this request.
    ''' </summary>
    Private Sub AddUserButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddUserButton.Click
        '
        ' the user has click the Add Button
        ' transfer to the insert page to add a user piece by piece...
        '

        '
        Response.Redirect("people_Manufacturers_Create.aspx", True)
    End Sub

    ''' <summary>
    ''' DataKeys is indexed by the row's position on the current page, which is why e.Item.ItemIndex
    ''' is used rather than a position in the whole table. The key goes into the query string as it
    ''' is.
    ''' </summary>
    Private Sub dgUsers_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgUsers.EditCommand
        '
        '
        Dim myKey As String = dgUsers.DataKeys(e.Item.ItemIndex)
        '
        Response.Redirect("people_Manufacturers_Edit.aspx?editID=" & myKey, True)

        '
    End Sub

    ''' <summary>
    ''' The sort expression is kept in ViewState so that later page changes and deletes bind in the
    ''' same order. CurrentPageIndex is not reset, so the grid stays on the same page number under
    ''' the new order.
    ''' </summary>
    Private Sub dgUsers_Sort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles dgUsers.SortCommand
        '
        ViewState("SortExpression") = e.SortExpression
        Bind()
        '
    End Sub

    Private Sub dgUsers_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgUsers.DeleteCommand
        '
        ' the admin has clicked Delete
        '
        Dim myKey As String = dgUsers.DataKeys(e.Item.ItemIndex)
        ' Delete reports success as a Boolean. On False the grid is not rebound and keeps showing
        ' the row.
        If ContactServices.Manufacturers.Delete(CInt(myKey)) Then
            ' When the last row on a page other than the first is removed, the grid moves back one
            ' page so that it is not bound to a page index past the end. For example, with a page
            ' size of 10 and 11 rows, deleting the single row on page index 1 moves the grid to
            ' index 0.
            If dgUsers.Items.Count = 1 AndAlso dgUsers.CurrentPageIndex > 0 Then
                dgUsers.CurrentPageIndex -= 1
            End If
            ' Bind runs after the page index adjustment so that the new index and the reduced row
            ' count are bound together.
            Bind()
        End If

        '
    End Sub

End Class
