' Builds the storefront's top navigation as two HTML strings: a row of tabs for the visible
' top-level categories, plus an admin tab for users allowed into the admin area, and a sub-menu
' listing the children of the active tab. Page_Load reads category tables and filters them through
' StripHiddenAndNonTopMenu. It then turns each row into a table cell through BuildCategoryLink or
' BuildCustomLink, both of which end in BuildLink. ActiveTab must be set before Load runs, since
' it decides which tab gets the "on" image and which category's children fill the sub-menu.
Imports System.Text
Imports TorriTra
Imports TorriTra.IXNOTRO.Core

Public Class MainMenu
    Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents litMenu As System.Web.UI.WebControls.Literal
    Protected WithEvents litSubMenu As System.Web.UI.WebControls.Literal

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Category id of the selected tab, 0 by default. A tab is drawn active, and its children
    ''' listed, only when a row's id equals this value.
    ''' </summary>
    Private _ActiveTab As Integer = 0
    Public Property ActiveTab() As Integer
        Get
            Return _ActiveTab
        End Get
        Set(ByVal Value As Integer)
            _ActiveTab = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Integer, T As Integer, FT, TT As Object, ActivePath As New Hashtable
        Dim sb As New StringBuilder
        Dim sb2 As New StringBuilder

        ' FT is the tab count of the first table. TT is the number of the table now being filled
        ' (1 = first). T counts the tabs placed in that table so far.
        FT = 0 : TT = 1 : T = 0
        ' sb holds the top tabs and sb2 the sub-menu. Each opens a borderless one-row table, and
        ' every wrap closes that table and opens another.
        sb.Append("<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>")
        sb2.Append("<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>")

        'Initial run to setup tabs
        If WebAppSettings.MainMenuShowCategories Then

            Dim ds As DataTable, CatID As Integer, CatName As String
            Dim MenuOffImage As String
            Dim MenuOnImage As String
            Dim CatCustomPage As Boolean
            Dim CustomPageURL As String
            Dim CatNewWindow As Boolean

            ' Children of parent 0 are taken as the top-level categories.
            ds = IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(0)
            StripHiddenAndNonTopMenu(ds)

            If Not ds Is Nothing Then
                'Determines the number of tabs on the first row
                If ds.Rows.Count <= WebAppSettings.MenuMaxTabs Then
                    FT = ds.Rows.Count
                Else
                    FT = ds.Rows.Count Mod WebAppSettings.MenuMaxTabs
                    If FT = 0 Then FT = WebAppSettings.MenuMaxTabs
                End If

                For I = 0 To ds.Rows.Count - 1
                    T = T + 1
                    ' Reset for each row so no value from the previous category carries over.
                    CatID = 0 : CatName = "" : MenuOffImage = "" : MenuOnImage = "" : CatCustomPage = False : CustomPageURL = "" : CatNewWindow = False
                    CatID = CType(ds.Rows(I)("id"), Integer)
                    CatName = CType(ds.Rows(I)("name"), String)
                    MenuOffImage = CType(ds.Rows(I)("MenuOffImageURL"), String)
                    MenuOnImage = CType(ds.Rows(I)("MenuOnImageURL"), String)

                    ' Flag columns are compared to 1; any other value counts as false.
                    If ds.Rows(I)("CustomPageOn") = 1 Then
                        CatCustomPage = True
                    Else
                        CatCustomPage = False
                    End If

                    CustomPageURL = CType(ds.Rows(I)("CustomPageURL"), String)
                    If ds.Rows(I)("CustomPageNewWindow") = 1 Then
                        CatNewWindow = True
                    Else
                        CatNewWindow = False
                    End If

                    ' Ordinary categories link to category.aspx. Categories with a custom page
                    ' link to their stored URL, in a new window when flagged. Only the active tab
                    ' uses the on image.
                    If CatCustomPage = False Then
                        If _ActiveTab = CatID Then
                            sb.Append(BuildCategoryLink(CatName, CatID, MenuOnImage, True))
                        Else
                            sb.Append(BuildCategoryLink(CatName, CatID, MenuOffImage, False))
                        End If
                    Else
                        If _ActiveTab = CatID Then
                            sb.Append(BuildCustomLink(CatName, CustomPageURL, CatNewWindow, MenuOnImage, True))
                        Else
                            sb.Append(BuildCustomLink(CatName, CustomPageURL, CatNewWindow, MenuOffImage, False))
                        End If
                    End If

                    ' No wrap follows the last row, so the final table never ends up empty. The
                    ' first table wraps at FT tabs and later ones at MenuMaxTabs, with T
                    ' restarting at 0 each time.
                    If I < ds.Rows.Count - 1 Then
                        If TT = 1 Then
                            If T = FT Then
                                sb.Append("</tr></table><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>")
                                T = 0
                                TT = TT + 1
                            End If
                        Else
                            If T = WebAppSettings.MenuMaxTabs Then
                                sb.Append("</tr></table><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>")
                                T = 0
                                TT = TT + 1
                            End If
                        End If
                    End If

                    ' The sub-menu is built inside the loop, when the active category is reached,
                    ' from that category's own children filtered the same way.
                    If _ActiveTab = CatID Then
                        Dim ds2 As DataTable = IXNOTRO.Core.CatalogServices.Categories.ListChildCategories(CatID)
                        StripHiddenAndNonTopMenu(ds2)

                        If Not ds2 Is Nothing Then
                            Dim T2 As Integer = 0, i2 As Integer, CatID2 As Integer, CatName2 As String
                            Dim MenuOffImage2 As String
                            Dim CatCustomPage2 As Boolean
                            Dim CustomPageURL2 As String
                            Dim CatNewWindow2 As Boolean

                            ' Sub-tabs always use the off image and are never marked active.
                            ' Unlike the top row, they wrap after each full MenuMaxTabs, so a
                            ' short remainder lands in the last table.
                            For i2 = 0 To ds2.Rows.Count - 1
                                T2 = T2 + 1
                                CatID2 = 0 : CatName2 = "" : MenuOffImage2 = "" : CatCustomPage2 = False : CustomPageURL2 = "" : CatNewWindow2 = False

                                CatID2 = CType(ds2.Rows(i2)("id"), Integer)
                                CatName2 = CType(ds2.Rows(i2)("name"), String)
                                MenuOffImage2 = CType(ds2.Rows(i2)("MenuOffImageURL"), String)

                                If ds2.Rows(i2)("CustomPageOn") = 1 Then
                                    CatCustomPage2 = True
                                Else
                                    CatCustomPage2 = False
                                End If

                                CustomPageURL2 = CType(ds2.Rows(i2)("CustomPageURL"), String)
                                If ds2.Rows(i2)("CustomPageNewWindow") = 1 Then
                                    CatNewWindow2 = True
                                Else
                                    CatNewWindow2 = False
                                End If

                                If CatCustomPage2 = False Then
                                    sb2.Append(BuildCategoryLink(CatName2, CatID2, MenuOffImage2, False))
                                Else
                                    sb2.Append(BuildCustomLink(CatName2, CustomPageURL2, CatNewWindow2, MenuOffImage2, False))
                                End If

                                If i2 < ds2.Rows.Count - 1 Then
                                    If T2 = WebAppSettings.MenuMaxTabs Then
                                        sb2.Append("</tr></table><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr>")
                                        T2 = 0
                                    End If

                                End If
                                CatID2 = 0 : CatName2 = Nothing : MenuOffImage2 = Nothing : CatCustomPage2 = Nothing : CustomPageURL2 = Nothing : CatNewWindow2 = Nothing
                            Next
                        End If
                        ds2 = Nothing
                    End If

                    CatID = 0 : CatName = Nothing : MenuOffImage = Nothing : MenuOnImage = Nothing : CatCustomPage = Nothing : CustomPageURL = Nothing : CatNewWindow = Nothing
                Next
            End If
            ds = Nothing
        End If

        'Append Admin button if a user is logged in
        If IXNOTRO.Core.SOLNOROStore.IsUserAuthenticated Then
            Dim RequiredRoles(0) As IXNOTRO.Core.Security.RolePermission
            RequiredRoles(0) = IXNOTRO.Core.Security.RolePermission.CanViewAdminArea
            If IXNOTRO.Core.SOLNOROStore.AuthorizeCurrentUser(RequiredRoles) Then
                sb.Append(BuildCustomLink("BV Admin", "BVAdmin/admindefault.aspx", False, IXNOTRO.Core.ImageHelper.GetThemedButton("BVAdmin.gif"), False))
            End If
        End If

        ' Closing tags are added even when no tab was written, so the markup stays balanced, with
        ' an empty row at worst.
        sb.Append("</tr></table>")
        sb2.Append("</tr></table>&nbsp;")

        'render menu
        litMenu.Text = sb.ToString
        litSubMenu.Text = sb2.ToString
        If litSubMenu.Text.Length < 1 Then litSubMenu.Text = "&nbsp;"

        ActivePath = Nothing
    End Sub

    ''' <summary>
    ''' Chooses the cell CSS class from the active flag ("MenuItemActive" or "MenuItem") and passes
    ''' everything else to BuildLink unchanged.
    ''' </summary>
    Private Function BuildCustomLink(ByVal displayName As String, ByVal url As String, ByVal openInNewWindow As Boolean, ByVal imageURL As String, ByVal active As Boolean) As String
        If active Then
            Return BuildLink("MenuItemActive", displayName, url, openInNewWindow, imageURL)
        Else
            Return BuildLink("MenuItem", displayName, url, openInNewWindow, imageURL)
        End If
    End Function

    ''' <summary>
    ''' Integer ids arrive here converted to text; id 12 yields "category.aspx?categoryID=12",
    ''' always opened in the same window.
    ''' </summary>
    Private Function BuildCategoryLink(ByVal displayName As String, ByVal categoryID As String, ByVal imageURL As String, ByVal active As Boolean) As String
        Dim url As String = "category.aspx?categoryID=" & categoryID
        Return BuildCustomLink(displayName, url, False, imageURL, active)
    End Function

    ''' <summary>
    ''' Emits one table cell holding an anchor of class "actuator". target="_blank" is added only
    ''' for new-window links. If the image URL is non-blank after trimming, the cell shows that
    ''' image with the display name as alt text; otherwise the name itself is the link text. Values
    ''' are inserted as given.
    ''' </summary>
    Private Function BuildLink(ByVal className As String, ByVal displayName As String, ByVal url As String, ByVal openInNewWindow As Boolean, ByVal imageURL As String) As String
        Dim sb As StringBuilder = New StringBuilder()
        sb.Append("<td class=""")
        sb.Append(className)
        sb.Append("""><a href=""")
        sb.Append(url)
        If openInNewWindow Then
            sb.Append(""" target=""_blank")
        End If
        sb.Append(""" class=""actuator"">")
        If imageURL.Trim.Length > 0 Then
            sb.Append("<img src=""")
            sb.Append(imageURL)
            sb.Append(""" border=""0"" alt=""")
            sb.Append(displayName)
            sb.Append(""">")
        Else
            sb.Append(displayName)
        End If
        sb.Append("</a></td>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Marks each row with Hidden = 1, or with ShowInTopMenu = 0, as deleted, and AcceptChanges
    ''' then drops those rows. The table is changed in place. Any exception, including one from a
    ''' Nothing table, is logged and swallowed, which is why callers still test for Nothing
    ''' afterwards.
    ''' </summary>
    Private Sub StripHiddenAndNonTopMenu(ByRef dt As DataTable)
        Try
            Dim r As Integer
            For r = 0 To dt.Rows.Count - 1
                'remove the hidden categories
                If dt.Rows(r)("Hidden") = 1 Then
                    dt.Rows(r).Delete()
                Else
                    'remove the categories not shared in the top menu
                    If dt.Rows(r)("ShowInTopMenu") = 0 Then
                        dt.Rows(r).Delete()
                    End If
                End If
            Next
            dt.AcceptChanges()
        Catch ex As Exception
            IXNOTRO.Core.EventLog.LogEvent(ex)
        End Try
    End Sub
End Class
