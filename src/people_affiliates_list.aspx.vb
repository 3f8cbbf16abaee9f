' Shows administrators a paged grid of affiliates and lets them open one for editing, delete one,
' or add one. Page_Load runs two permission checks and, on the first request only, fills the meta
' tags and loads the grid. LoadAffiliates is the only place that reads affiliates, updates the
' count label, corrects the page index and binds the grid. The delete and page-change handlers
' change state first and then call it again. Adding creates a record with defaults from the
' application settings and, if that succeeds, opens it in the editor page.
Imports TorriTra.IXNOTRO.Core

Public Class Users_Affiliates
    Inherits BaseAdminPage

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

    Protected WithEvents lblResponse As System.Web.UI.WebControls.Label
    Protected WithEvents btnAddNew As System.Web.UI.WebControls.ImageButton
    Protected WithEvents EditButton As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage

    Protected WithEvents dgCategoriesList As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.EditSystemSettings)
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageMarketingSetup)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If
        ' Postbacks skip this load; the delete and page-change handlers rebind the grid
        ' themselves.
        If Not Page.IsPostBack Then
            Me.LoadAffiliates()
        End If

    End Sub

    Private Sub LoadAffiliates()
        Dim dt As DataTable
        dt = ContactServices.Affiliates.ToDataTable


        Dim tmpInt As Integer = 0
        tmpInt = dt.Rows.Count
        If tmpInt > 0 Then
            Me.lblResponse.Text = "Found " & tmpInt.ToString & " Affiliates"
        Else
            Me.lblResponse.Text = "No Affiliates Found"
        End If

        ' Pulls the page index back when rows have shrunk past it. With PageSize 10 and index 2,
        ' deleting down to 20 rows gives 2*10 >= 20, so the index becomes (20-1)\10 = 1. With no
        ' rows, (0-1)\10 is 0, and Math.Max keeps it at 0.
        If Me.dgCategoriesList.CurrentPageIndex > 0 AndAlso Me.dgCategoriesList.CurrentPageIndex * Me.dgCategoriesList.PageSize >= tmpInt Then
            Me.dgCategoriesList.CurrentPageIndex = Math.Max(0, (tmpInt - 1) \ Me.dgCategoriesList.PageSize)
        End If

        Me.dgCategoriesList.DataSource = dt
        Me.dgCategoriesList.DataBind()
    End Sub

    Public Sub dgCategoriesList_Edit(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCategoriesList.EditCommand
        ' ItemIndex is the row's position on the current page, which is what DataKeys is indexed
        ' by.
        Response.Redirect("people_affiliates_edit.aspx?ID=" & Me.dgCategoriesList.DataKeys(e.Item.ItemIndex), True)
    End Sub

    Public Sub dgCategoriesList_Delete(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgCategoriesList.DeleteCommand
        ' The stored key goes through a string before being converted to the integer ID for the
        ' delete.
        Dim tmpString As String = CStr(Me.dgCategoriesList.DataKeys(e.Item.ItemIndex))
        ContactServices.Affiliates.Delete(CInt(tmpString))
        ' Rebinding updates the count and lets the page-index check handle a page that is now
        ' empty.
        LoadAffiliates()
    End Sub
    Private Sub btnAddNew_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddNew.Click
        Dim oAffiliate As New Contacts.Affiliate
        oAffiliate.DisplayName = "New Affiliate"
        ' New affiliates start with the site-wide commission and referral settings; the editor
        ' page can change them.
        oAffiliate.CommissionAmount = CType(WebAppSettings.AffiliateCommission, Decimal)
        oAffiliate.CommissionType = WebAppSettings.AffiliateCommissionType
        oAffiliate.ReferralDays = WebAppSettings.AffiliateReferralDays
        Try
            Dim retVal As Integer = -1
            retVal = ContactServices.Affiliates.CreateNew(oAffiliate)
            ' Only a positive result counts as success, but the editor link uses oAffiliate.ID
            ' rather than retVal.
            If retVal > 0 Then
                'setup done success, go to editor
                Page.SmartNavigation = False  'Needed to activate Response.redirect
                Response.Redirect("people_Affiliates_edit.aspx?id=" & oAffiliate.ID)
            Else
                msg.ShowError("Couldn't Add Affiliate")
            End If
        Catch ex As System.Exception
            msg.ShowException(ex)
        End Try
        oAffiliate = Nothing
    End Sub

    Private Sub dgCategoriesList_PageIndexChanged(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles dgCategoriesList.PageIndexChanged
        ' The new index must be set before LoadAffiliates, which checks it against the row count
        ' and then binds.
        dgCategoriesList.CurrentPageIndex = e.NewPageIndex
        LoadAffiliates()
    End Sub

End Class
