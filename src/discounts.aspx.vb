' Admin page that lists discounts in a DataGrid and lets the user delete one or add a new one.
' FillList binds the grid from DiscountingServices.Discounts, on the first request and again after
' each delete, and ItemDataBound replaces each data row's first cell with a readable label for its
' ApplyTo value. Adding creates a product discount with fixed defaults and redirects to the edit
' page for the new record.
Imports System
Imports System.Web.UI.WebControls
Imports TorriTra.IXNOTRO.Core
Imports TorriTra.IXNOTRO.Core.DiscountingServices

Public Class discounts
    Inherits BaseAdminPage

    Protected WithEvents lblResponse As System.Web.UI.WebControls.Label
    Protected WithEvents btnAddDiscount As System.Web.UI.WebControls.ImageButton
    Protected WithEvents DeleteButton As MetaBuilders.WebControls.ConfirmedImageButton
    Protected WithEvents MetaDescriptionControl As TorriTra.WebControls.MetaTag
    Protected WithEvents MetaKeywordsControl As TorriTra.WebControls.MetaTag
    Protected WithEvents msg As TorriTra.WebControls.WebPageMessage
    Protected WithEvents dgList As System.Web.UI.WebControls.DataGrid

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
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanView)
        SOLNOROStore.CheckThisPage(Security.RolePermission.CanEdit)

        If Not Page.IsPostBack Then
            MetaKeywordsControl.Content = WebAppSettings.MetaKeywords
            MetaDescriptionControl.Content = WebAppSettings.MetaDescription
        End If

        ' After the first request the grid keeps its rows through postbacks; a delete calls
        ' FillList itself.
        If (Not Page.IsPostBack) Then FillList()

    End Sub

    Sub FillList()

        ' Clears old messages first, so an exception caught below is the only message shown.
        msg.Clear()

        Try
            dgList.DataSource = DiscountingServices.Discounts.ToDataTable()
            dgList.DataBind()

            ' The count comes from the grid's bound items, not from the data table itself.
            lblResponse.Text = dgList.Items.Count & " Discounts Found"

        Catch ex As Exception
            msg.ShowException(ex)
        End Try

    End Sub


    Sub DeleteButton_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgList.DeleteCommand
        ' The row's key is found through its ItemIndex in DataKeys and converted with CInt, which
        ' throws on a non-numeric key; this handler has no Try block.
        Dim id As String = CType(dgList.DataKeys(e.Item.ItemIndex), String)
        DiscountingServices.Discounts.Delete(CInt(id))
        ' Rebinding removes the deleted row and refreshes the count text.
        FillList()
    End Sub

    Private Sub dgList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgList.ItemDataBound
        ' Only data rows carry a DataItem; header, footer and other item types are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim applyTo As String = "unknown"
            ' Any ApplyTo value other than these three leaves the label as "unknown".
            Select Case e.Item.DataItem("ApplyTo")
                Case Discounting.DiscountType.Order
                    applyTo = "Order Discount"

                Case Discounting.DiscountType.Product
                    applyTo = "Product Discount"

                Case Discounting.DiscountType.Shipping
                    applyTo = "Shipping Method Discount"
            End Select
            CType(e.Item, TableRow).Cells(0).Text = applyTo
        End If
    End Sub

    Private Sub btnAddDiscount_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddDiscount.Click
        Dim d As New Discounting.Discount()
        ' The new discount runs one week: created on the 1st, it ends on the 8th.
        d.StartDate = Date.Today
        d.EndDate = Date.Today.AddDays(7)
        d.AmountType = TorriTra.IXNOTRO.Core.Discounting.DiscountAmountType.Amount
        d.ApplyTo = Discounting.DiscountType.Product
        ' A fixed amount of 0 with QualifyQty 1 and QualifyTotal 0.01 is the starting point the
        ' edit page opens with.
        d.Amount = 0
        d.QualifyQty = 1
        d.QualifyTotal = 0.01D
        d.ExclusiveOffer = False
        d.MaxUsesPerCustomer = 1

        Try
            If DiscountingServices.Discounts.CreateNew(d) Then
                Page.SmartNavigation = False 'redirect will send you to the top of the destination page. not this page. weird, but fine.
                ' The id passed is d.ID as read after CreateNew returns True; doc=1 is passed
                ' along unchanged.
                Response.Redirect("products_discounts_edit.aspx?id=" & d.ID & "&doc=1")
            Else
                msg.ShowError("Error While Adding New Discount!")
            End If
        Catch ex As System.Exception
            msg.ShowException(ex)
        End Try

    End Sub

End Class
