' Shows a paged DataGrid of countries with an Active checkbox on each row and saves edits to those
' flags. After both permission checks, Page_Load binds the grid only on the first request;
' postbacks rely on the grid's restored state. ItemDataBound sets each checkbox from the row's
' "active" column. The save button reads the checkboxes back, writes each changed country, and
' then rebinds. Paging also rebinds through LoadCountries.
#Region " Imports "

Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core.Content
Imports TorriTra.IXNOTRO.Core.ContentServices
Imports TorriTra.IXNOTRO.Core

#End Region

Partial Public Class configuration_countries
    Inherits BaseAdminPage

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Public Methods "

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load


        SOLNOROStore.CheckThisPage(Security.RolePermission.StoreAdminOrVendorAdminPermission)
        SOLNOROStore.CheckThisPage(Security.RolePermission.Edit_Discounts_Promotions)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

        End If

        If Not (Page.IsPostBack) Then
            LoadCountries()
        End If

    End Sub

    Public Sub LoadCountries()

        Try
            dgCountries.DataSource = Countries.GetAllCountries(True)
            dgCountries.DataBind()

        Catch exc As Exception

            ' A failure in the lookup or the bind is shown in the message control instead of
            ' propagating, which leaves the grid unbound.
            msg.ShowException(exc)

        End Try

    End Sub

    Public Sub dgCountries_PageIndexChanged(ByVal sender As Object, ByVal e As DataGridPageChangedEventArgs) Handles dgCountries.PageIndexChanged

        ' The DataGrid does not change pages by itself, so the new index is set and the data is
        ' bound again.
        dgCountries.CurrentPageIndex = e.NewPageIndex
        LoadCountries()

    End Sub

    Private Sub dgCountries_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgCountries.ItemDataBound

        ' Only data rows carry a DataItem, so header, footer and pager rows are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim chkActive As CheckBox = DirectCast(e.Item.FindControl("chkActive"), CheckBox)
            If Not chkActive Is Nothing Then
                ' Only a value equal to 1 checks the box; any other value leaves it unchecked.
                If e.Item.DataItem("active") = 1 Then
                    chkActive.Checked = True
                Else
                    chkActive.Checked = False
                End If
            End If
        End If

    End Sub

    Private Sub btnSaveChanges_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveChanges.Click
        Dim item As DataGridItem
        ' Items holds only the rows on the current page, so each save covers that page alone.
        For Each item In dgCountries.Items
            If item.ItemType = ListItemType.AlternatingItem Or item.ItemType = ListItemType.Item Then
                Dim chkActive As CheckBox = DirectCast(item.FindControl("chkActive"), CheckBox)
                If Not chkActive Is Nothing Then

                    ' The row's data key is used as the country code for the lookup.
                    Dim oC As Country = Countries.GetByCode(CType((dgCountries.DataKeys(item.ItemIndex)), String))
                    ' A code with no matching country is skipped without notice.
                    If (Not oC Is Nothing) Then
                        oC.Active = chkActive.Checked
                        Countries.Update(oC)
                    End If
                    oC = Nothing
                End If
            End If
        Next
        ' Rebinding shows the stored values after the updates.
        LoadCountries()
        ' This message appears even when some rows were skipped.
        msg.ShowOK("Changes Saved")
    End Sub

#End Region

End Class
