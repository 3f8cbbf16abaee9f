' Admin page for viewing, adding, editing and deleting the regions of a country picked from a
' drop-down. Page_Load checks permissions, then on the first request fills the country list,
' preselects the country from the query string and binds the regions grid. LoadRegions is the
' single rebind path that every handler ends with. It copies the list's selected country code into
' ViewState before fetching, so ViewState always follows the current selection. Edit state lives
' only in the grid's EditItemIndex, which handlers set before rebinding.
Imports TorriTra.IXNOTRO.Core.ContentServices.Countries
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.Core.Content
Imports System.Web.UI.WebControls


Public Class configuration_countries_regions

    Inherits BaseAdminPage

    Protected WithEvents inName As System.Web.UI.WebControls.TextBox
    Protected WithEvents inAbbreviation As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddNewRegion As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lstCountries As System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnGo As System.Web.UI.WebControls.ImageButton
    Protected WithEvents FirstFocus1 As MetaBuilders.WebControls.FirstFocus
    Protected WithEvents DefaultButtons1 As MetaBuilders.WebControls.DefaultButtons
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents dgRegions As DataGrid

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

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Two separate checks, one per permission, run on every request, postbacks included.
        SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.Catalog})
        SOLNOROStore.CheckThisPage(New TorriTra.IXNOTRO.Core.Security.RolePermission() {TorriTra.IXNOTRO.Core.Security.RolePermission.CatalogEntry})
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If

        If Not Page.IsPostBack Then
            ' Request.Params lookups ignore case, so "countryid" and "countryID" read the same
            ' key. A value matching no list item leaves the list's default selection, and
            ' LoadRegions then replaces ViewState with that selected value.
            ViewState("CountryID") = 0
            If Request.Params("countryid") <> Nothing Then
                ViewState("CountryID") = Request.Params("countryID")
            End If
            'Don't attempt to catch these errors they will be handled elsewhere
            ' so that this code can remain clean.
            LoadCountries()
            'set selected on countries DDL
            SetCountries(ViewState("CountryID"))

            ' Must come after SetCountries, because LoadRegions reads the selected list item to
            ' choose which country's regions to fetch.
            LoadRegions()
        End If

    End Sub

    Private Sub btnAddNewRegion_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddNewRegion.Click
        msg.Clear()
        Try
            ' The country comes from the selected item's Value, which LoadCountries binds to the
            ' country Code field.
            Dim oRegion As New Region
            oRegion.Name = inName.Text
            oRegion.CountryCode = lstCountries.SelectedItem.Value
            oRegion.Abbreviation = inAbbreviation.Text
            oRegion.Save()
            msg.ShowOK("Added: " & oRegion.Name)
            oRegion = Nothing
            ' The inputs are cleared only after a successful save, so on an exception the typed
            ' text stays for correction.
            LoadRegions()
            inName.Text = ""
            inAbbreviation.Text = ""
        Catch ex As Exception
            msg.ShowException(ex)
            EventLog.LogEvent(ex)
        End Try
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnGo.Click
        LoadRegions()

    End Sub

    Sub LoadRegions()
        Try
            ' If the list is empty, SelectedItem is Nothing and this line throws. The exception is
            ' caught below and shown, and the grid stays unbound.
            ViewState("CountryID") = lstCountries.SelectedItem.Value
            dgRegions.DataSource = GetRegionsForCountry(ViewState("CountryID"))
            dgRegions.DataBind()
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

    Sub LoadCountries()
        Try
            lstCountries.DataSource = Countries.GetAllCountries(True)
            lstCountries.DataTextField = "DisplayName"
            lstCountries.DataValueField = "Code"
            lstCountries.DataBind()
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

    Sub SetCountries(ByVal sID As String)
        Try
            Dim I As New ListItem
            ' FindByValue returns Nothing when no item matches, replacing the ListItem created on
            ' the line above.
            I = lstCountries.Items.FindByValue(sID)
            If I IsNot Nothing Then
                I.Selected = True
            End If
            I = Nothing
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub

    'These are the edit functions
    Sub dgRegions_Edit(ByVal Source As Object, ByVal E As DataGridCommandEventArgs) Handles dgRegions.EditCommand
        ' ItemIndex is the row's position in the grid as currently bound. Rebinding is needed so
        ' that row renders its edit template.
        dgRegions.EditItemIndex = E.Item.ItemIndex
        LoadRegions()
    End Sub

    Sub dgRegions_Cancel(ByVal Source As Object, ByVal E As DataGridCommandEventArgs) Handles dgRegions.CancelCommand
        dgRegions.EditItemIndex = -1
        LoadRegions()
    End Sub

    Sub dgRegions_Update(ByVal Source As Object, ByVal E As DataGridCommandEventArgs) Handles dgRegions.UpdateCommand
        Try
            ' The edit template must place TextBoxes with IDs "name" and "abbreviation" in cells 1
            ' and 2. Otherwise the variable is Nothing, and reading Text throws into the Catch.
            Dim tbName As TextBox = E.Item.Cells(1).FindControl("name")
            Dim tbAbbreviation As TextBox = E.Item.Cells(2).FindControl("abbreviation")
            'Fetch the regionCode of the region currently being edited
            Dim regionCode As String = dgRegions.DataKeys(E.Item.ItemIndex)

            Dim oRegion As New Region
            ' When Load returns False nothing is written, yet the grid still leaves edit mode and
            ' rebinds.
            If oRegion.Load(regionCode) Then
                oRegion.Name = tbName.Text
                oRegion.Abbreviation = tbAbbreviation.Text
                oRegion.Update()
            End If
            oRegion = Nothing
            dgRegions.EditItemIndex = -1
            LoadRegions()
        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' This does the same rebind as btnGo, so either control shows the newly chosen country.
    ''' </summary>
    Sub lstCountries_OnChange(ByVal Sender As Object, ByVal E As EventArgs) Handles lstCountries.SelectedIndexChanged
        LoadRegions()
    End Sub

    Public Sub dgRegions_Delete(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgRegions.DeleteCommand
        ' The key is found by row position, as in the update handler; rebinding afterwards drops
        ' the deleted row.
        Dim regionCode As String = dgRegions.DataKeys(e.Item.ItemIndex)
        DeleteRegion(regionCode)
        LoadRegions()
    End Sub


End Class
