' Admin page that edits ten pricing levels, each a discount type and an amount shown as a dropdown
' and text box pair. On the first request Page_Load runs two permission checks, sets the meta
' tags, keeps any incoming "id" in ViewState and fills the form from the stored levels. Saving
' fetches the levels again, copies the form values onto them and writes them back. After a cancel,
' or a save whose fetch succeeded, the user goes back either to that user's edit page or to the
' user list.
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.Utilities
Imports TorriTra.IXNOTRO.Core.Discounting
Imports TorriTra.IXNOTRO.Core.DiscountingServices

Partial Class people_PricingLevels
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Page Load"

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

	Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Both permission checks run on every request, postbacks included, before any data is
		' read.
		SOLNOROStore.CheckThisPage(Security.RolePermission.People_Users)
        SOLNOROStore.CheckThisPage(Security.RolePermission.WholeSale_Users)

		If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' save where we came from if we did
        If Not Page.IsPostBack Then
            If Not (Request.Params("id") Is Nothing) Then
                Dim UserID As String

                UserID = Request.Params("id")
                ' The id is kept as a string in ViewState so it survives the button postback, and
                ' it is not validated here. RedirectOnComplete parses it later.
                ViewState("UserID") = UserID
            End If

            'fill data controls
            LoadPricingLevels()
        End If
    End Sub

#End Region

#Region "Helper functions"

    ''' <summary>
    ''' Set only by Save when GetAll returns Nothing, and read by btnSave_Click. A new page instance
    ''' is made for each request, so it begins as False on every postback.
    ''' </summary>
    Private saveLoadFailed As Boolean = False

    Private Sub LoadPricingLevels()
        ' get pricing levels
        Dim pl As PricingLevel()

        pl = DiscountingServices.PricingLevels.GetAll()

        If (Not (pl) Is Nothing) Then
            ' Array index n fills lstPricingType(n+1) and AmountField(n+1). The dropdown item is
            ' chosen by the enum's integer text, so a PricingType whose value is 2 selects the
            ' item whose value is "2".
            lstPricingType1.SelectByValue(CType(pl(0).PricingType, Integer).ToString)
            AmountField1.Text = pl(0).Amount
            lstPricingType2.SelectByValue(CType(pl(1).PricingType, Integer).ToString)
            AmountField2.Text = pl(1).Amount
            lstPricingType3.SelectByValue(CType(pl(2).PricingType, Integer).ToString)
            AmountField3.Text = pl(2).Amount
            lstPricingType4.SelectByValue(CType(pl(3).PricingType, Integer).ToString)
            AmountField4.Text = pl(3).Amount
            lstPricingType5.SelectByValue(CType(pl(4).PricingType, Integer).ToString)
            AmountField5.Text = pl(4).Amount
            lstPricingType6.SelectByValue(CType(pl(5).PricingType, Integer).ToString)
            AmountField6.Text = pl(5).Amount
            lstPricingType7.SelectByValue(CType(pl(6).PricingType, Integer).ToString)
            AmountField7.Text = pl(6).Amount
            lstPricingType8.SelectByValue(CType(pl(7).PricingType, Integer).ToString)
            AmountField8.Text = pl(7).Amount
            lstPricingType9.SelectByValue(CType(pl(8).PricingType, Integer).ToString)
            AmountField9.Text = pl(8).Amount
            lstPricingType10.SelectByValue(CType(pl(9).PricingType, Integer).ToString)
            AmountField10.Text = pl(9).Amount
        Else
            Me.msg.ShowError("Couldn't Load Pricing Levels!")
        End If

        'cleanup
        pl = Nothing
    End Sub

    Private Sub Save()
        ' get pricing levels
        Dim pl As PricingLevel()

        pl = DiscountingServices.PricingLevels.GetAll()

        If (Not (pl) Is Nothing) Then

            ' The levels are fetched again rather than kept from the first load, so only
            ' PricingType and Amount are overwritten and every other property keeps its fetched
            ' value. Each dropdown's string value is converted to SaleDiscountType and each amount
            ' text is converted implicitly.
            pl(0).PricingType = CType(lstPricingType1.SelectedValue, SaleDiscountType)
            pl(0).Amount = AmountField1.Text
            pl(1).PricingType = CType(lstPricingType2.SelectedValue, SaleDiscountType)
            pl(1).Amount = AmountField2.Text
            pl(2).PricingType = CType(lstPricingType3.SelectedValue, SaleDiscountType)
            pl(2).Amount = AmountField3.Text
            pl(3).PricingType = CType(lstPricingType4.SelectedValue, SaleDiscountType)
            pl(3).Amount = AmountField4.Text
            pl(4).PricingType = CType(lstPricingType5.SelectedValue, SaleDiscountType)
            pl(4).Amount = AmountField5.Text
            pl(5).PricingType = CType(lstPricingType6.SelectedValue, SaleDiscountType)
            pl(5).Amount = AmountField6.Text
            pl(6).PricingType = CType(lstPricingType7.SelectedValue, SaleDiscountType)
            pl(6).Amount = AmountField7.Text
            pl(7).PricingType = CType(lstPricingType8.SelectedValue, SaleDiscountType)
            pl(7).Amount = AmountField8.Text
            pl(8).PricingType = CType(lstPricingType9.SelectedValue, SaleDiscountType)
            pl(8).Amount = AmountField9.Text
            pl(9).PricingType = CType(lstPricingType10.SelectedValue, SaleDiscountType)
            pl(9).Amount = AmountField10.Text


            ' The whole array of ten edited levels is passed to Update in a single call.
            DiscountingServices.PricingLevels.Update(pl)
        Else
            saveLoadFailed = True
            Me.msg.ShowError("Couldn't Load Pricing Levels!")
        End If

        'cleanup
        pl = Nothing
    End Sub

#End Region

#Region "Button Actions"
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCancel.Click
        ' Cancel skips Save, so nothing on the form is written.
        RedirectOnComplete()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSave.Click
        ' Clears any earlier message before saving. RedirectOnComplete runs after Save unless the levels could not be loaded.
        msg.Clear()
        Save()
        ' When the fetch fails, no redirect happens, so the error shown by Save stays on the page.
        If Not saveLoadFailed Then
            RedirectOnComplete()
        End If
    End Sub

    Private Sub RedirectOnComplete()
        Dim UserID As Integer
        UserID = -1
        If ViewState("UserID") <> Nothing Then
            Try
                ' CInt throws on text that is not numeric, and the catch then falls back to -1.
                ' For example, "42" gives 42, while "abc" gives -1.
                UserID = CInt(ViewState("UserID"))
            Catch ex As Exception
                UserID = -1
            End Try

        End If

        ' Only a positive id leads to the edit page, so "42" goes to people_Users_edit.aspx?id=42.
        ' An id of 0, a negative id or one that failed to parse goes to people_Users.aspx.
        If UserID > 0 Then
            ' The query string uses the raw stored string, not the parsed integer.
            Response.Redirect("people_Users_edit.aspx?id=" & ViewState("UserID"))
        Else
            Response.Redirect("people_Users.aspx")
        End If
    End Sub
#End Region

End Class
