Imports TorriTra.IXNOTRO

Public Class Products_ProductChoices
    Inherits BaseAdminPage


    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag

    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag

    Protected WithEvents btnNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstChoiceType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnEdit As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnDelete As System.Web.UI.WebControls.ImageButton
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgChoices As System.Web.UI.WebControls.DataGrid

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Page Loads "


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The checks run on every request, postbacks included, before any button handler on this
        ' page runs.
        Core.SOLNOROStore.CheckThisPage(New Core.Security.RolePermission() {Core.Security.RolePermission.CatalogManagement})
        Core.SOLNOROStore.CheckThisPage(New Core.Security.RolePermission() {Core.Security.RolePermission.SharedPropertiesManagement})
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
            FillList()
        End If


    End Sub

#End Region

    Private Sub FillList()
        Dim dt As DataTable
        Dim typeCodeName As String

        dt = Core.CatalogServices.ProductChoices.GetAllShared()
        ' If no table comes back, the grid is not rebound and keeps whatever it showed before.
        If Not dt Is Nothing Then
            'Modify:  add a new column to the datatable so I can make the name of the type code show
            'up instead of the integer type codes

            'Add the new column to the datatable
            dt.Columns.Add("TypeCodeName", Type.GetType("System.String"))

            'Loop through all rows and populate the TypeCodeName field appropriately based on the
            'integer type code for the choice.
            typeCodeName = ""

            Dim x As Integer
            For x = 0 To dt.Rows.Count - 1
                typeCodeName = "?"
                ' These codes must match the values in lstChoiceType and the branches in
                ' btnNew_Click. Any code not listed here is shown as "?" rather than failing.
                Select Case dt.Rows(x)("TypeCode")
                    Case 1
                        typeCodeName = "Text Input"
                    Case 2
                        typeCodeName = "Drop Down List"
                    Case 8
                        typeCodeName = "Radio Button List"
                    Case 9
                        typeCodeName = "HTML Area"
                    Case 21
                        typeCodeName = "Accessory Checkbox"
                    Case 22
                        typeCodeName = "Accessory Radio Button List"
                    Case 23
                        typeCodeName = "Accessory Drop Down List"
                    Case Else
                        typeCodeName = "?"
                End Select
                dt.Rows(x)("TypeCodeName") = typeCodeName
            Next

            'Datagrid uses datatable.  So, changes I've made to datatable are translated to datagrid.
            dgChoices.DataSource = dt
            dgChoices.DataBind()

        End If

        dt = Nothing

    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnNew.Click
        Dim aChoice As New Core.Catalog.ProductChoice
        Dim sSelType As String

        aChoice.IsShared = True
        aChoice.DisplayName = "New Shared Choice"
        sSelType = lstChoiceType.SelectedValue
        ' The values are the lstChoiceType item values. Any unexpected value falls back to a text
        ' input, the same as "1".
        If sSelType = "1" Then
            aChoice.PropertyName = "New Text Input"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.TextArea
            ' Text inputs start 20 columns wide. Every other type uses 1, which leaves the width
            ' to the edit page.
            aChoice.TextColumns = 20
        ElseIf sSelType = "2" Then
            aChoice.PropertyName = "New Drop Down List"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.DropDownList
            aChoice.TextColumns = 1
        ElseIf sSelType = "8" Then
            aChoice.PropertyName = "New Radio Button List"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.RadioButtonList
            aChoice.TextColumns = 1
        ElseIf sSelType = "9" Then
            aChoice.PropertyName = "New HTML Area"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.HTMLArea
            aChoice.TextColumns = 1
        ElseIf sSelType = "21" Then
            aChoice.PropertyName = "New Accessory Checkbox"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.AccessoryCheck
            aChoice.TextColumns = 1
        ElseIf sSelType = "22" Then
            aChoice.PropertyName = "New Accessory Radio Button List"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.AccessoryRadio
            aChoice.TextColumns = 1
        ElseIf sSelType = "23" Then
            aChoice.PropertyName = "New Accessory Dropdown List"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.AccessoryDrop
            aChoice.TextColumns = 1
        Else
            aChoice.PropertyName = "New Text Input"
            aChoice.TypeCode = Core.Catalog.ProductChoiceType.TextArea
            aChoice.TextColumns = 20
        End If

        ' These apply to every type, whatever was selected.
        aChoice.TextRows = 1
        aChoice.TextWrap = True
        If (Core.CatalogServices.ProductChoices.CreateNew(aChoice) = True) Then
            ' This relies on CreateNew having filled in aChoice.ID. Redirect ends the request, so
            ' nothing after it runs on success.
            Response.Redirect("Products_ProductChoices_Edit.aspx?id=" & aChoice.ID & "&DOC=1")
        Else
            msg.ShowError("Couldn't Create New Choice!")
            Trace.Write("Coudn't Create New Property!")
        End If
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click
        Dim aList As ArrayList

        msg.Clear()
        aList = Me.GetSelectedChoices()
        If (aList.Count < 1) Then
            msg.ShowWarning("Please select an item first.")
        Else
            ' Only the first selected choice is edited. Any others are ignored.
            Response.Redirect("Products_ProductChoices_edit.aspx?id=" & aList(0))
        End If
    End Sub

    Private Function GetSelectedChoices() As ArrayList
        ' returns an array list of the names of selected
        ' products.   The names returned (which also the the ID's
        ' of the Shared choices) are used as the "IDs" for marking
        ' rows in the grid as selected even when they are not on the
        ' same page of the grid
        Dim aList As New ArrayList
        Dim intIndex As Integer

        ' Column 0 of the grid must stay the RowSelectorColumn, or this cast throws. DataKeys must
        ' hold the choice IDs, because the selected indexes are turned into keys here.
        Dim rowselector As MetaBuilders.WebControls.RowSelectorColumn = CType(dgChoices.Columns.Item(0), MetaBuilders.WebControls.RowSelectorColumn)

        For Each intIndex In rowselector.SelectedIndexes
            aList.Add(dgChoices.DataKeys(intIndex))
        Next
        Return aList
    End Function

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDelete.Click
        Dim aList As ArrayList
        Dim intIndex As Integer

        aList = GetSelectedChoices()
        ' Each delete has its own Try, so one failure is logged and the remaining selections are
        ' still attempted. The user sees no message either way, only the refreshed grid.
        For intIndex = 0 To aList.Count - 1
            Try
                ' delete anything selected
                ' if not in use
                Core.CatalogServices.ProductChoices.Delete(aList(intIndex))
            Catch exc As Exception
                Core.EventLog.LogEvent(exc)
            End Try
        Next
        ' re-populate the grid
        FillList()
    End Sub

    Protected WithEvents btnClone As System.Web.UI.WebControls.ImageButton
    Protected WithEvents CloneIDField As System.Web.UI.WebControls.TextBox

    Private Sub btnClone_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnClone.Click
        Dim aList As ArrayList

        ' Get the name of the selected choice
        aList = Me.GetSelectedChoices()
        ' Only the first selected choice is cloned. A name made only of spaces counts as empty,
        ' and the trimmed text is what gets passed on. The grid is refilled on every path,
        ' including the warnings.
        If (aList.Count < 1) Then
            ' Have the user choose a choice first
            msg.ShowWarning("Please select a choice to clone first.")
        ElseIf (Me.CloneIDField.Text.Trim.Length < 1) Then
            ' Have the user enter the new choice name
            msg.ShowWarning("Please enter a new choice name to clone a choice")
        Else
            ' Create the new cloned choice by calling the Clone Function and passing in the new name and the original choice ID
            If Core.CatalogServices.ProductChoices.Clone(Me.CloneIDField.Text.Trim, aList(0)) Then
                ' If successful, tell the user 
                msg.ShowOK("Choice Cloned")
            Else
                ' If error, tell the user
                msg.ShowError("Error while cloning!")
            End If
        End If
        ' re-populate the grid
        FillList()
    End Sub

End Class
