Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.Taxes

''' <summary>
''' Edits one tax rate (configuration_taxes_edit.aspx?id=, with mode=new for one the taxes page has
''' just added): its country, region, postal code, tax class and rate. Save and Cancel go back to
''' configuration_taxes.aspx; cancelling a new rate removes it.
''' </summary>
Partial Public Class configuration_taxes_edit
    Inherits BaseAdminPage

    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents lstCountry As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents lstRegion As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents PostalCodeField As System.Web.UI.WebControls.TextBox
    Protected WithEvents lstTaxClass As TorriTra.WebControls.SelectDropDownList
    Protected WithEvents RateField As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnCancel As System.Web.UI.WebControls.ImageButton
    Protected WithEvents btnSave As System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' Runs both permission checks on every request. On the first request it loads the tax named by
    ''' the id query value and fills the form from it; a tax that fails to load sends the admin back
    ''' to the taxes list. A missing or non-numeric id goes through Val as 0.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SOLNOROStore.CheckThisPage(Security.RolePermission.accessAdmin)
        SOLNOROStore.CheckThisPage(Security.RolePermission.accessConfigIndex)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
            Dim t As New Tax
            If Not t.Load(CInt(Val(Request.QueryString("id")))) Then
                Response.Redirect("configuration_taxes.aspx", True)
            End If
            lstCountry.DataSource = ContentServices.Countries.GetAllCountries()
            lstCountry.DataTextField = "DisplayName"
            lstCountry.DataValueField = "Code"
            lstCountry.DataBind()
            lstCountry.SelectByValue(t.CountryCode)
            ' Regions are listed only after the country is selected, because LoadRegions reads
            ' lstCountry.SelectedValue. The region is then picked from that list, where 0 is the
            ' all-regions entry.
            LoadRegions()
            lstRegion.SelectByValue(CStr(t.RegionID))
            PostalCodeField.Text = t.PostalCode
            ' Tax class 0 stands for all taxable items and is listed ahead of the classes read
            ' from the database.
            lstTaxClass.Items.Add(New ListItem("All Taxable Items", "0"))
            For Each r As DataRow In TaxServices.TaxesClasses.ListTaxClasses().Rows
                lstTaxClass.Items.Add(New ListItem(CStr(r("DisplayName")), CStr(r("ID"))))
            Next
            lstTaxClass.SelectByValue(CStr(t.TaxClass))
            ' The format keeps up to four decimals and drops trailing zeros: 7.25 shows as 7.25, 7
            ' as 7 and 0.12345 as 0.1235.
            RateField.Text = t.Rate.ToString("0.####")
        End If
    End Sub

    ' The regions of the chosen country, after the entry for all of them (0).
    Private Sub LoadRegions()
        lstRegion.Items.Clear()
        lstRegion.Items.Add(New ListItem("All States/Regions", "0"))
        For Each r As DataRow In ContentServices.Countries.GetRegionsForCountry(lstCountry.SelectedValue).Rows
            lstRegion.Items.Add(New ListItem(CStr(r("Name")), CStr(r("ID"))))
        Next
    End Sub

    ''' <summary>
    ''' Rebuilding the list after a country change drops the old region choice, so the first entry,
    ''' all regions, is selected again.
    ''' </summary>
    Private Sub lstCountry_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCountry.SelectedIndexChanged
        LoadRegions()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        msg.Clear()
        Dim rate As Decimal
        ' The rate is parsed before anything is loaded, so a non-numeric rate leaves the stored
        ' tax untouched and keeps the admin on the page.
        If Not Decimal.TryParse(RateField.Text.Trim, rate) Then
            msg.ShowError("Please enter the rate as a number, such as 7.25 for 7.25%.")
            Return
        End If
        Dim t As New Tax
        ' The tax is loaded again from the query id and every field is overwritten. If it no
        ' longer loads, nothing is saved and the page still returns to the list.
        If t.Load(CInt(Val(Request.QueryString("id")))) Then
            t.CountryCode = lstCountry.SelectedValue
            t.RegionID = CInt(lstRegion.SelectedValue)
            t.PostalCode = PostalCodeField.Text.Trim
            t.TaxClass = CInt(lstTaxClass.SelectedValue)
            t.Rate = rate
            If Not t.Save() Then
                msg.ShowError("Unable to save the tax!")
                Return
            End If
        End If
        Response.Redirect("configuration_taxes.aspx", True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Only a rate opened with mode=new is deleted on cancel; cancelling an existing rate
        ' leaves it as stored.
        If Request.QueryString("mode") = "new" Then
            TaxServices.DeleteTax(CInt(Val(Request.QueryString("id"))))
        End If
        Response.Redirect("configuration_taxes.aspx", True)
    End Sub

End Class
