' Admin page that lists vendors within an alphabetical range in a grid, with paging, sorting,
' deleting, and links out to create and edit pages. Page_Load checks role permissions, copies
' StartCharacter and EndCharacter from the request into ViewState, and binds only on the first
' request. After that, the paging, sorting and successful-delete handlers change ViewState or the
' page index and then call Bind. Bind fills in a default range, refreshes the letter links,
' fetches the rows, applies any stored sort and binds the grid. The range and sort live in
' ViewState so they survive postbacks.
#Region " Namespaces "

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ContactServices

#End Region

Partial Public Class Users_Vendors
    Inherits BaseAdminPage

#Region " Windows Form Designer generated code "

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        '**Static Code starts here** '
        TorriTra.IXNOTRO.Core.SOLNOROStore.CheckThisPage(TorriTra.IXNOTRO.Core.Security.RolePermission.SiteConfiguration, TorriTra.IXNOTRO.Core.Security.RolePermission.UserManagerVendors)

        If Not Page.IsPostBack Then

            'Meta Tags
            Me.MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            Me.MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription

        End If
        '**Static Code ends here**
        If (Not Request.Params("StartCharacter") Is Nothing) Then
            ViewState("StartCharacter") = Request.Params("StartCharacter")
        End If


        If (Not Request.Params("EndCharacter") Is Nothing) Then
            ViewState("EndCharacter") = Request.Params("EndCharacter")
        End If

        ' Only the first request binds here. On a postback the handlers that change state call
        ' Bind themselves.
        If Not Page.IsPostBack Then
            'Show the contents.
            Bind()
        End If
    End Sub

    ''' <summary>
    ''' Defaults apply only when no range came from the request. A first visit with no parameters
    ''' queries from "A" to "ZZZZZZZZ".
    ''' </summary>
    Public Sub Bind()
        If ViewState("StartCharacter") Is Nothing Then
            ViewState("StartCharacter") = "A"
        End If
        If ViewState("EndCharacter") Is Nothing Then
            ViewState("EndCharacter") = "ZZZZZZZZ"
        End If
        SetAlphabetStyles()

        Dim dv As DataTable = ContactServices.Vendors.ListVendorsAlphabetical(CStr(ViewState("StartCharacter")), CStr(ViewState("EndCharacter")))

        ' This is the total row count for the range, not the number of rows on the current grid
        ' page.
        Me.lblUsers.Text = dv.Rows.Count & " vendors found"
        If ViewState("SortExpression") IsNot Nothing Then
            ' The sort goes on DefaultView, which is the object the grid binds to. It is stored in
            ' ViewState, so it carries over to later paging and deletes.
            dv.DefaultView.Sort = CStr(ViewState("SortExpression"))
        End If
        dgUsers.DataSource = dv.DefaultView
        dgUsers.DataBind()
    End Sub

    ''' <summary>
    ''' Indexes 0 to 25 map in order to the A–Z links and index 26 maps to lnkNumber. The returned
    ''' array must have at least 27 elements or this throws. A letter whose count is zero gets a
    ''' disabled link, so if i(2) is 0, lnkC cannot be clicked.
    ''' </summary>
    Public Sub SetAlphabetStyles()
        Dim i As Integer()
        i = ContactServices.Vendors.ListVendorsAlphabeticalCount()
        If i(0) > 0 Then
            lnkA.Enabled = True
        Else
            lnkA.Enabled = False
        End If
        If i(1) > 0 Then
            lnkB.Enabled = True
        Else
            lnkB.Enabled = False
        End If
        If i(2) > 0 Then
            lnkC.Enabled = True
        Else
            lnkC.Enabled = False
        End If
        If i(3) > 0 Then
            lnkD.Enabled = True
        Else
            lnkD.Enabled = False
        End If
        If i(4) > 0 Then
            lnkE.Enabled = True
        Else
            lnkE.Enabled = False
        End If
        If i(5) > 0 Then
            lnkF.Enabled = True
        Else
            lnkF.Enabled = False
        End If
        If i(6) > 0 Then
            lnkG.Enabled = True
        Else
            lnkG.Enabled = False
        End If
        If i(7) > 0 Then
            lnkH.Enabled = True
        Else
            lnkH.Enabled = False
        End If
        If i(8) > 0 Then
            lnkI.Enabled = True
        Else
            lnkI.Enabled = False
        End If
        If i(9) > 0 Then
            lnkJ.Enabled = True
        Else
            lnkJ.Enabled = False
        End If
        If i(10) > 0 Then
            lnkK.Enabled = True
        Else
            lnkK.Enabled = False
        End If
        If i(11) > 0 Then
            lnkL.Enabled = True
        Else
            lnkL.Enabled = False
        End If
        If i(12) > 0 Then
            lnkM.Enabled = True
        Else
            lnkM.Enabled = False
        End If
        If i(13) > 0 Then
            lnkN.Enabled = True
        Else
            lnkN.Enabled = False
        End If
        If i(14) > 0 Then
            lnkO.Enabled = True
        Else
            lnkO.Enabled = False
        End If
        If i(15) > 0 Then
            lnkP.Enabled = True
        Else
            lnkP.Enabled = False
        End If
        If i(16) > 0 Then
            lnkQ.Enabled = True
        Else
            lnkQ.Enabled = False
        End If
        If i(17) > 0 Then
            lnkR.Enabled = True
        Else
            lnkR.Enabled = False
        End If
        If i(18) > 0 Then
            lnkS.Enabled = True
        Else
            lnkS.Enabled = False
        End If
        If i(19) > 0 Then
            lnkT.Enabled = True
        Else
            lnkT.Enabled = False
        End If
        If i(20) > 0 Then
            lnkU.Enabled = True
        Else
            lnkU.Enabled = False
        End If
        If i(21) > 0 Then
            lnkV.Enabled = True
        Else
            lnkV.Enabled = False
        End If
        If i(22) > 0 Then
            lnkW.Enabled = True
        Else
            lnkW.Enabled = False
        End If
        If i(23) > 0 Then
            lnkX.Enabled = True
        Else
            lnkX.Enabled = False
        End If
        If i(24) > 0 Then
            lnkY.Enabled = True
        Else
            lnkY.Enabled = False
        End If
        If i(25) > 0 Then
            lnkZ.Enabled = True
        Else
            lnkZ.Enabled = False
        End If
        If i(26) > 0 Then
            lnkNumber.Enabled = True
        Else
            lnkNumber.Enabled = False
        End If
    End Sub


    Public Sub dgUsers_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgUsers.PageIndexChanged
        ' The new index must be set before Bind so that DataBind renders the requested page.
        dgUsers.CurrentPageIndex = e.NewPageIndex
        Bind()
    End Sub

    Private Sub AddUserButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles AddUserButton.Click
        ' Passing True ends the response, so no code after the redirect runs.
        Response.Redirect("people_Vendors_Create.aspx", True)
    End Sub

    Private Sub dgUsers_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgUsers.EditCommand
        'Redirect to edit page.
        Dim UserID As String = CStr(dgUsers.DataKeys(e.Item.ItemIndex))
        Response.Redirect("people_Vendors_Edit.aspx?editID=" & UserID, True)
    End Sub

    Private Sub dgUsers_Sort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles dgUsers.SortCommand

        ' The raw expression replaces any earlier one. Clicking the same column twice sets the
        ' same value, so the direction never toggles.
        ViewState("SortExpression") = e.SortExpression
        Bind()

    End Sub

    Private Sub dgUsers_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgUsers.DeleteCommand
        Dim UserID As String = CStr(dgUsers.DataKeys(e.Item.ItemIndex))
        ' If Delete returns False, nothing is rebound and the grid keeps showing the row.
        If ContactServices.Vendors.Delete(CInt(UserID)) Then
            ' If the deleted row was the only one on a later page, the grid steps back one page so
            ' it does not point past the last page. For example, page index 3 holding one item
            ' becomes 2. On the first page the index stays at 0.
            If dgUsers.Items.Count = 1 AndAlso dgUsers.CurrentPageIndex > 0 Then dgUsers.CurrentPageIndex -= 1
            Bind()
        End If
    End Sub


End Class
