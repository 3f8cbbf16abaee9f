' Lets an admin browse and edit a category tree one level at a time: a parent link, a list of the
' categories at the current level, and a list of the children of the current category. Every
' change of current category goes through SetCategoryID, which validates the ID, stores it in
' ViewState and session, and calls LoadLists to refill the three controls from a three-table
' dataset. Edit and delete redirect to other pages, up and down reorder and then reload, and the
' two create buttons add a category either beside the current one or under it. Page_Load resolves
' the starting category only on first load; postbacks rely on ViewState("CategoryID").
Imports TorriTra.IXNOTRO.Core.Security
Imports TorriTra.IXNOTRO.Core.Catalog
Imports TorriTra.IXNOTRO.Core
Imports System.Data.SqlClient

''' <summary>
''' Category browser page. ViewState("CategoryID") holds the category being shown, and
''' ViewState("ParentID") holds the parent ID from the last load, and is absent when there is no parent.
''' </summary>
Public Class products_categories
    Inherits BaseAdminPage

    Protected WithEvents CategoryNameField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnDown As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnUp As System.Web.UI.WebControls.ImageButton
    Protected WithEvents CurrentCategoryName As System.Web.UI.WebControls.Label
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents lnkParent As System.Web.UI.WebControls.LinkButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lstCurrent As System.Web.UI.WebControls.ListBox
    Protected WithEvents lstSubs As System.Web.UI.WebControls.ListBox
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents SubCategoryField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnNewSub As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents NewRootCategoryButton As System.Web.UI.WebControls.ImageButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any page state
        ' is read.
        SOLNOROStore.CheckThisPage(RolePermission.GlobalAdmin)
        SOLNOROStore.CheckThisPage(RolePermission.ProductFeatures)

        ' Put user code to initialize the page here
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription


            ' A missing or unparseable ID becomes -1, which SetCategoryID treats as "no ID given".
            ' For example, ?CategoryID=abc makes Integer.Parse throw, so catID is -1.
            Dim catID As Integer = 0

            ' Get any overriding ID first (passed in or saved in session var)

            If Request.Params("CategoryID") Is Nothing Then
                catID = -1
            Else
                Try
                    catID = Integer.Parse(Request.Params("categoryID"))
                Catch ex As Exception
                    catID = -1
                End Try
            End If

            SetCategoryID(catID)
        End If
    End Sub

    ''' <summary>
    ''' Turns a requested ID into one that exists, then shows it; every navigation handler calls
    ''' this method. It is the only place that writes ViewState("CategoryID") and the two session
    ''' keys. Example: a request for 42 where GetCategory returns Nothing gives -1, and then 0, so
    ''' the page opens at category 0.
    ''' </summary>
    Private Sub SetCategoryID(ByVal catID As Integer)

        ' Only do the following if this page is being loaded again, or an ID is passed in
        If catID < 0 AndAlso Not (Session("LastBrowseCategoryID") Is Nothing) Then
            catID = CType(Session("LastBrowseCategoryID"), Integer)
        End If

        If catID >= 0 Then
            Dim cat As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.GetCategory(catID)
            If cat Is Nothing Then
                catID = -1
            Else
                ' A category whose returned ID differs from the one asked for is handled as not
                ' found.
                If cat.ID <> catID Then catID = -1
            End If
        End If

        ' Any ID that could not be resolved ends up as 0, never negative.
        If catID < 0 Then catID = 0

        ViewState("CategoryID") = catID
        ' LastBrowseCategoryID is read back at the top of this method when no ID is given.
        Session("LastBrowseCategoryID") = catID
        Session("LastCategoryID") = catID

        LoadLists()

    End Sub

    ''' <summary>
    ''' Expects table 0 to hold the parent row (Name, ID), table 1 the categories at the current
    ''' level, and table 2 the children of the current category. With fewer than three tables it
    ''' only shows an error and leaves the controls as they were.
    ''' </summary>
    Private Sub LoadLists()
        Dim nds As DataSet = TorriTra.IXNOTRO.Core.CatalogServices.Categories.ListNeighborCategories(CType(ViewState("CategoryID"), Integer))
        If Not nds Is Nothing Then
            If nds.Tables.Count < 3 Then
                msg.ShowError("Dataset not fully populated")
            Else
                If nds.Tables(0).Rows.Count > 0 Then
                    lnkParent.Visible = True
                    lnkParent.Text = CStr(nds.Tables(0).Rows(0).Item("Name"))
                    ' lnkParent_Click, btnDelete_Click and NewRootCategoryButton_Click read this
                    ' stored parent ID, and it is removed when there is no parent row.
                    ViewState("ParentID") = nds.Tables(0).Rows(0).Item("ID")
                Else
                    lnkParent.Visible = False
                    ViewState.Remove("ParentID")
                End If

                ' When table 1 is empty, lstCurrent is neither rebound nor hidden, so it keeps its
                ' earlier items and visibility.
                If (nds.Tables(1).Rows.Count > 0) Then
                    lstCurrent.Visible = True
                    lstCurrent.DataSource = nds.Tables(1)
                    lstCurrent.DataBind()
                    ' Selecting the current category after the rebind makes edit, delete, up and
                    ' down act on it by default; ClearSelection first ensures only that one item
                    ' is selected.
                    If Not lstCurrent.Items.FindByValue(CType(ViewState("CategoryID"), String)) Is Nothing Then
                        lstCurrent.ClearSelection()
                        lstCurrent.Items.FindByValue(CType(ViewState("CategoryID"), String)).Selected = True
                    End If
                End If
                lstSubs.DataSource = nds.Tables(2)
                lstSubs.DataBind()
            End If
        Else
            msg.ShowError("Couldn't Load Neighbor DataSet")
        End If
        ' The dataset is disposed once binding is done; the list controls keep the items they
        ' already bound.
        If Not nds Is Nothing Then nds.Dispose()
    End Sub


    Private Sub lstCurrent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCurrent.SelectedIndexChanged
        ' Choosing a sibling makes it the current category, so the parent link and child list are
        ' reloaded for it.
        SetCategoryID(CInt(lstCurrent.SelectedValue))
    End Sub

    Private Sub lstSubs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSubs.SelectedIndexChanged
        SetCategoryID(CInt(lstSubs.SelectedValue))
    End Sub


    Private Sub lnkParent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkParent.Click
        SetCategoryID(CType(ViewState("ParentID"), Integer))
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click
        If Not lstCurrent.SelectedItem Is Nothing Then
            Response.Redirect("products_categories_edit.aspx?id=" & lstCurrent.SelectedValue)
        End If
    End Sub

    ''' <summary>
    ''' Passes the delete page a retID to return to. That is the previous sibling, or the next one
    ''' when the first item is selected, or the parent when the selected item is the only one.
    ''' Example: with siblings 5, 8 and 9 and 5 selected at index 0, the redirect uses id=5 and
    ''' retID=8.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        If Not lstCurrent.SelectedItem Is Nothing Then
            If lstCurrent.Items.Count > 1 Then
                If lstCurrent.SelectedIndex > 0 Then
                    Response.Redirect("products_categories_delete.aspx?id=" & lstCurrent.SelectedValue & "&retID=" & lstCurrent.Items(lstCurrent.SelectedIndex - 1).Value)
                Else
                    Response.Redirect("products_categories_delete.aspx?id=" & lstCurrent.SelectedValue & "&retID=" & lstCurrent.Items(lstCurrent.SelectedIndex + 1).Value)
                End If
            Else
                Response.Redirect("products_categories_delete.aspx?id=" & lstCurrent.SelectedValue & "&retID=" & ViewState("ParentID"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the category under ViewState("ParentID"), so it sits beside the current category.
    ''' When that entry is absent, CType converts Nothing to 0. On success, SetCategoryID makes the
    ''' new category current.
    ''' </summary>
    Private Sub NewRootCategoryButton_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles NewRootCategoryButton.Click
        msg.Clear()
        ' Only the exact default text is rejected; any other text, including an empty field, goes
        ' on to the duplicate-name check.
        If CategoryNameField.Text = "New Category" Then
            msg.ShowWarning("Please enter your new category name instead of ""New Category""")
            Return
        End If
        If TorriTra.IXNOTRO.Core.CatalogServices.Categories.CategoryNameAlreadyExists(CategoryNameField.Text, CType(ViewState("ParentID"), System.Int32)) = False Then
            Dim cat As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.CreateNewCategory(CategoryNameField.Text, CType(ViewState("ParentID"), System.Int32))
            ' added to show the new category that has been saved
            If Not cat Is Nothing Then
                SetCategoryID(cat.ID)
            Else
                msg.ShowError("Couldn't Add Category")
            End If
        Else
            msg.ShowWarning("A category with that name already exist. Please select another name.")
            Return
        End If
    End Sub

    Private Sub btnNewSub_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNewSub.Click
        msg.Clear()
        If SubCategoryField.Text = "New Category" Then
            msg.ShowWarning("Please enter your new sub category name instead of ""New Category""")
            Return
        End If
        ' Creates the category under the current category. LoadLists then refreshes the lists
        ' without changing the current category, so the new child appears in lstSubs.
        If TorriTra.IXNOTRO.Core.CatalogServices.Categories.CategoryNameAlreadyExists(SubCategoryField.Text, CType(ViewState("CategoryID"), System.Int32)) = False Then
            Dim cat As Category = TorriTra.IXNOTRO.Core.CatalogServices.Categories.CreateNewCategory(SubCategoryField.Text, CType(ViewState("CategoryID"), System.Int32))
            If Not cat Is Nothing Then
                LoadLists()
            Else
                msg.ShowError("Couldn't Add Category")
            End If
        Else
            msg.ShowWarning("A category with that name already exist. Please select another name.")
            Return
        End If
    End Sub

    ''' <summary>
    ''' The lists are reloaded only when MoveCategoryUp reports success; otherwise the page stays as
    ''' it was.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnUp.Click
        If Not (lstCurrent.SelectedItem Is Nothing) Then
            If TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryUp(CInt(lstCurrent.SelectedValue)) Then
                LoadLists()
            End If
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDown.Click
        If Not (lstCurrent.SelectedItem Is Nothing) Then
            If TorriTra.IXNOTRO.Core.CatalogServices.Categories.MoveCategoryDown(CInt(lstCurrent.SelectedValue)) Then
                LoadLists()
            End If
        End If

    End Sub


End Class
