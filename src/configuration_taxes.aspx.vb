' Lists tax records in a paged DataGrid, deletes a chosen row, and creates a blank tax before
' sending the administrator to its edit page. Page_Load checks permissions and, on the first
' request only, sets the meta tags and binds the grid through LoadTaxes. The delete and paging
' handlers adjust CurrentPageIndex and then rebind through the same method. ItemDataBound loads
' each row's Tax again by its data key and turns its codes and IDs into readable labels, falling
' back to raw values or "All ..." text.
#Region " Imported Namespaces "
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Taxes
#End Region

Partial Public Class configuration_taxes
    Inherits BaseAdminPage


    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton


    Protected WithEvents dgTaxes As System.Web.UI.WebControls.DataGrid
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents btnAddTax As System.Web.UI.WebControls.ImageButton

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

    'entry event
    Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load
        ' Both permission checks run on every request, postbacks included, before any grid work
        ' happens.
        SOLNOROStore.CheckThisPage(Security.RolePermission.accessAdmin)

        SOLNOROStore.CheckThisPage(Security.RolePermission.accessConfigIndex)
        If Page.IsPostBack = False Then
            MetaKeywordsControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = TorriTra.IXNOTRO.Core.WebAppSettings.MetaDescription
        End If
        ' Binding happens only on the first request. Postback handlers rebind after they change
        ' the data or the page index, so the grid and its DataKeys come from view state until
        ' then.
        If Page.IsPostBack = False Then LoadTaxes()
    End Sub
    Sub LoadTaxes()
        Try
            Me.dgTaxes.DataSource = TaxServices.ListTaxes()
            Me.dgTaxes.DataBind()
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub
    Sub dgTaxes_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgTaxes.DeleteCommand
        ' DataKeys is indexed by the item's position on the current page, so this is the key of
        ' the row whose delete command fired.
        Dim TaxId As String = Me.dgTaxes.DataKeys(e.Item.ItemIndex)
        TaxServices.DeleteTax(CType(TaxId, Integer))
        ' If the deleted row was the only one on a page after the first, the grid steps back one
        ' page so the rebind does not point past the last page. For example, one item on page
        ' index 2 moves the grid to index 1.
        If Me.dgTaxes.Items.Count = 1 AndAlso Me.dgTaxes.CurrentPageIndex > 0 Then Me.dgTaxes.CurrentPageIndex -= 1
        LoadTaxes()
    End Sub
    Sub dgTaxes_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgTaxes.PageIndexChanged
        ' The new index must be set before LoadTaxes, because DataBind uses it to pick which rows
        ' to show.
        Me.dgTaxes.CurrentPageIndex = e.NewPageIndex
        LoadTaxes()
    End Sub
    Private Sub btnAddTax_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddTax.Click
        msg.Clear()
        Try
            'add tax
            Dim newId As Integer = 0
            Dim newtax As New Tax
            ' These placeholder values create a minimal record that the edit page is expected to
            ' complete.
            newtax.CountryCode = "en-US"
            newtax.RegionID = 0
            newtax.PostalCode = String.Empty
            newtax.Rate = 0.0
            ' newId stays 0 when Save returns False, which leads to the error branch below.
            If newtax.Save() Then newId = newtax.ID

            'redirect to the edit page for the newly created tax
            If (newId > 0) Then
                Response.Redirect(String.Concat("configuration_taxes_edit.aspx?mode=new&id=", newId.ToString), True)
            Else
                msg.ShowError("Unable to add new tax!")
            End If
        Catch ex As Exception
            msg.ShowException(ex)
        End Try
    End Sub
    Private Sub dgTaxes_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgTaxes.ItemDataBound
        ' Only data rows carry data keys, so header, footer and pager items are skipped.
        If ((e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem)) Then
            ' Each bound row triggers a separate Tax load plus lookups for country, region and tax
            ' class.
            Dim id As Integer = Me.dgTaxes.DataKeys(e.Item.ItemIndex)
            Dim oTax As New Tax
            If (oTax.Load(id) = True) Then
                Dim CountryInfo As Label = CType(e.Item.FindControl("CountryInfo"), Label)
                Dim RegionInfo As Label = CType(e.Item.FindControl("RegionInfo"), Label)
                Dim PostalCodeInfo As Label = CType(e.Item.FindControl("PostalCodeInfo"), Label)
                Dim TaxTypeInfo As Label = CType(e.Item.FindControl("TaxTypeInfo"), Label)
                Dim RateInfo As Label = CType(e.Item.FindControl("RateInfo"), Label)

                If Not (CountryInfo Is Nothing) Then
                    ' When no country matches the code, the label shows the raw code instead.
                    Dim oCountry As TorriTra.IXNOTRO.Core.Content.Country = ContentServices.Countries.GetByCode(oTax.CountryCode)
                    If Not oCountry Is Nothing Then
                        CountryInfo.Text = oCountry.DisplayName
                    Else
                        CountryInfo.Text = oTax.CountryCode
                    End If
                    oCountry = Nothing
                End If
                If Not (RegionInfo Is Nothing) Then
                    ' A RegionID of 0 or less means the tax applies to every region. If a positive
                    ' ID fails to load, the label shows the country code instead.
                    If (oTax.RegionID > 0) Then
                        Dim regionData As New TorriTra.IXNOTRO.Core.Content.Region
                        If Not regionData.Load(CStr(oTax.RegionID)) Then
                            RegionInfo.Text = oTax.CountryCode
                        Else
                            'region
                            RegionInfo.Text = regionData.Name
                        End If
                        regionData = Nothing
                    Else
                        RegionInfo.Text = "All States/Regions"
                    End If
                End If
                If Not (PostalCodeInfo Is Nothing) Then
                    ' A blank or whitespace-only postal code is shown as applying to all codes.
                    If (oTax.PostalCode.Trim.Length > 0) Then
                        PostalCodeInfo.Text = oTax.PostalCode
                    Else
                        PostalCodeInfo.Text = "All Zip/Postal Codes"
                    End If
                End If
                If Not (TaxTypeInfo Is Nothing) Then
                    ' A TaxClass of 0 or less means all taxable items. If a class fails to load,
                    ' the label shows its number.
                    If oTax.TaxClass > 0 Then
                        Dim oTaxClass As New Taxes.TaxClass
                        If (oTaxClass.Load(oTax.TaxClass) = True) Then
                            TaxTypeInfo.Text = oTaxClass.DisplayName
                        Else
                            TaxTypeInfo.Text = CStr(oTax.TaxClass)
                        End If
                        oTaxClass = Nothing
                    Else
                        TaxTypeInfo.Text = "All Taxable Items"
                    End If
                End If
                If Not (RateInfo Is Nothing) Then
                    ' Rate holds a percentage, and {0:p} multiplies by 100, so the value is
                    ' divided first. For example, 7.5 becomes 0.075 and prints as 7.50 % in the
                    ' current culture's format.
                    RateInfo.Text = String.Format("{0:p}", oTax.Rate / 100)
                End If
                CountryInfo = Nothing
                RegionInfo = Nothing
                PostalCodeInfo = Nothing
                TaxTypeInfo = Nothing
                RateInfo = Nothing
            End If
            oTax = Nothing
        End If
    End Sub
End Class
