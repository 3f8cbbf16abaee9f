' Shows every sale from DiscountingServices.Sales in a grid, with a readable description built for
' each row as it is bound. The page needs two permission checks, run in sequence. The grid's
' delete and edit commands find the clicked sale's ID through DataKeys. Delete removes the sale
' and rebinds. Edit goes to the edit page. The add button creates a new sale with fixed starting
' values and then redirects to the edit page for its ID.
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.DiscountingServices

Public Class Sales
    Inherits BaseAdminPage

#Region " Web Form Designer Generated Code "

    Protected WithEvents dgList As System.Web.UI.WebControls.DataGrid
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents btnAddDiscount As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lblResponse As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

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
        'Put user code to initialize the page here
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageSpecials)
        ' Each permission is passed in its own call, and both calls run on every request.
        SOLNOROStore.CheckThisPage(Security.RolePermission.ManageDiscounts)
        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription

        End If
        If Not Page.IsPostBack Then
            ' The grid is bound only on the first request, so later changes appear only after
            ' FillList is called again, as the delete handler does.
            FillList()
        End If
    End Sub
    Sub FillList()
        msg.Clear()
        dgList.DataSource = DiscountingServices.Sales.ToDataTable
        dgList.DataBind()
    End Sub

    Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.DeleteCommand
        ' DataKeys holds one key per bound row in display order, so the row's ItemIndex picks the
        ' clicked sale's key.
        Dim ID As String = dgList.DataKeys(e.Item.ItemIndex)
        DiscountingServices.Sales.DeleteSale(CInt(ID))
        FillList()
    End Sub

    Private Sub dgList_EditCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles dgList.EditCommand
        Dim ID As String = dgList.DataKeys(e.Item.ItemIndex)
        Response.Redirect("products_Sales_Edit.aspx?id=" & ID)
    End Sub

    Private Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgList.ItemDataBound

        'Exit if not a valid row.
        If e.Item.ItemType <> ListItemType.AlternatingItem And e.Item.ItemType <> ListItemType.Item Then
            Exit Sub
        End If

        'Locate all the objects to be populated.
        Dim lblDetails As Label = CType(e.Item.FindControl("DetailsLabel"), Label)
        If lblDetails Is Nothing Then
            Exit Sub
        End If

        'Fill the object with data.
        Dim SaleType As Discounting.SaleType = CType(e.Item.DataItem("SaleType"), Discounting.SaleType)
        Dim DiscountType As Discounting.SaleDiscountType = CType(e.Item.DataItem("DiscountType"), Discounting.SaleDiscountType)
        Dim Amount As Double = CType(e.Item.DataItem("Amount"), Double)

        ' If no case matches, the label keeps its template text and the discount line is appended
        ' to it.
        Select Case SaleType
            Case Discounting.SaleType.Product
                lblDetails.Text = "Product Sale<br>"
            Case Discounting.SaleType.Category
                lblDetails.Text = "Category Sale<br>"
            Case Discounting.SaleType.StoreWide
                lblDetails.Text = "Storewide Sale<br>"
        End Select

        Select Case DiscountType
            Case Discounting.SaleDiscountType.Percent
                ' Percentage types store a whole number, and the "p" format multiplies by 100. So
                ' an Amount of 15 becomes 0.15 and shows as 15 percent in the current culture's
                ' format.
                lblDetails.Text &= String.Format("{0:p}", Amount / 100) & " off List Price"
            Case Discounting.SaleDiscountType.AdjustCost
                ' Cost and amount-off adjustments are money values, formatted as currency without
                ' scaling. An Amount of 5 shows as 5 in the local currency.
                lblDetails.Text &= String.Format("{0:C}", Amount) & " above Site Cost"
            Case Discounting.SaleDiscountType.AdjustPrice
                lblDetails.Text &= String.Format("{0:p}", Amount / 100) & " above Site Cost"
            Case Discounting.SaleDiscountType.Amount
                lblDetails.Text &= String.Format("{0:p}", Amount / 100) & " off Site Price"
            Case Discounting.SaleDiscountType.AmountOff
                lblDetails.Text &= String.Format("{0:C}", Amount) & " off Site Price"
        End Select

    End Sub

    Private Sub btnAddDiscount_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddDiscount.Click
        msg.Clear()
        ' The sale is created as store-wide with the Amount discount type, and both date arguments
        ' are the current time. The user then edits it on the next page.
        Dim s As Discounting.Sale = DiscountingServices.Sales.CreateNewSale(Discounting.SaleType.StoreWide, Discounting.SaleDiscountType.Amount, False, 0, Now, Now)
        If Not s Is Nothing Then
            Page.SmartNavigation = False
            Dim URL As String = "products_sales_edit.aspx?id=" & s.ID & "&doc=1"
            Response.Redirect(URL)
        Else
            ' A Nothing result leaves the user on this page with an error instead of redirecting.
            msg.ShowError("Error while creating sale!")
        End If
    End Sub

End Class
